Imports System.Xml
Imports Complex_Number_Class
Imports CustomFormControls

Partial Public Class VNAUncertaintySupport

    ''' <summary>
    ''' The engine of the CalibrationEngine list's index: 0 StatistiCAL, 1 SOLT, 2 TSM, 3 SOL,
    ''' 4 WaveMatrix, 5 multiline TRL, 6 LS, 7 and on the user DLL's UserDLL_CalEng1, 2, ...
    ''' </summary>
    Public Shared Function NewCalibrationEngine(ByVal Index As Integer, ByVal DLLPath As String) As Object
        ' Index -1 arrives when nothing is selected in the list and is treated like 0. From index
        ' 7 onward the class name is built from Index minus 6, so index 7 loads
        ' UserDLL.UserDLL_CalEng1 and index 9 loads UserDLL_CalEng3 from the DLL at DLLPath.
        Select Case Index
            Case 0, -1
                Return New CalEng_StatistiCAL
            Case 1
                Return New CalEng_SOLT
            Case 2
                Return New CalEng_TSM
            Case 3
                Return New CalEng_SOL
            Case 4
                Return New CalEng_WaveMatrix
            Case 5
                Return New CalEng_mTRL
            Case 6
                Return New CalEng_LS
            Case Else
                Return MenuModule.GetObjectInDLL("UserDLL.UserDLL_CalEng" & (Index - 6).ToString, DLLPath)
        End Select
    End Function

    ''' <summary>
    ''' Reads the expanded menu of the VNA Uncertainty Calculator: picks the engine, hands it the
    ''' standards of the before calibration (the after calibration when the before list is empty),
    ''' reads the DUTs and the options, and builds the Monte-Carlo and sensitivity mechanism lists
    ''' (frequencies of the measurements, EpsEff, switch and isolation terms). With InitializeMenu 1
    ''' or 2 the engine then initializes (1) or re-opens (2) its menu in ResultsDirectory\Initialize.
    ''' Problems are returned in ErrorReport.
    ''' </summary>
    Public Sub Setup(ByVal InitializeMenu As Integer, ByVal menuDoc As XmlDocument, ByRef ErrorReport As String, ByVal DLLPath As String, ByVal StartupPath As String)
        Dim Root As XmlElement = menuDoc.DocumentElement
        ' GetMenuValue returns an empty string for a missing element, and Val of that is 0, so a
        ' menu without this control selects StatistiCAL.
        Dim EngineIndex As Integer = CInt(Val(GetMenuValue(Root, "Controls/CalibrationEngine", "SelectedIndex")))
        myCurrentCalibrationEngine = NewCalibrationEngine(EngineIndex, DLLPath)
        ' Only the user-DLL branch of NewCalibrationEngine can end here; the built-in engines are
        ' always constructed.
        If myCurrentCalibrationEngine Is Nothing Then
            ErrorReport = "Could not load calibration engine " & EngineIndex.ToString & " from " & DLLPath
            Exit Sub
        End If
        ' These flags are read from the engine object at run time. Every engine class has to
        ' expose them under exactly these names, including the spelling
        ' AlgorithIsWaveRepresentation.
        AlgorithmIsMultiport = myCurrentCalibrationEngine.AlgorithmIsMultiport
        AlgorithIsWaveRepresentation = myCurrentCalibrationEngine.AlgorithIsWaveRepresentation
        AlgorithmIsOneport = myCurrentCalibrationEngine.AlgorithmIsOneport
        VNADataType_SelectedIndex = CInt(Val(GetMenuValue(Root, "Controls/VNADataType", "SelectedIndex")))
        ' The VNANumberOfPorts list: two ports, one port, then three, four, ... ports.
        Dim PortsIndex As Integer = CInt(Val(GetMenuValue(Root, "Controls/VNANumberOfPorts", "SelectedIndex")))
        ' Worked cases: index 0 gives 2 ports, index 1 gives 1 port, index 2 gives 3 ports and
        ' index 3 gives 4 ports.
        NumberOfPorts = 2
        If PortsIndex = 1 Then NumberOfPorts = 1
        If PortsIndex > 1 Then NumberOfPorts = PortsIndex + 1

        ResultsDirectory_Text = GetMenuValue(Root, "MenuStripTextBoxes/ResultsDirectory", "Text")
        DUTSuffix = GetMenuValue(Root, "MenuStripTextBoxes/DUTSuffix", "Text")
        NumberMonteCarloSimulations_Text = GetMenuValue(Root, "MenuStripTextBoxes/NumberMonteCarloSimulations", "Text")
        ' A check item counts as on only when its Checked attribute is exactly "True", so a
        ' missing item reads as off.
        MonteCarloAnalysisToolStripMenuItem_Checked = GetMenuValue(Root, "MenuStripItems/MonteCarloAnalysisToolStripMenuItem", "Checked") = "True"
        CovarianceAnalysisToolStripMenuItem_Checked = GetMenuValue(Root, "MenuStripItems/CovarianceAnalysisToolStripMenuItem", "Checked") = "True"
        RunCalculationsInParallel = GetMenuValue(Root, "MenuStripItems/RunCalculationsInParallel", "Checked") = "True"
        VerboseReportingToolStripMenuItem_Checked = GetMenuValue(Root, "MenuStripItems/VerboseReportingToolStripMenuItem", "Checked") = "True"
        FormAverageOfDUTMeasurementsToolStripMenuItem_Checked = GetMenuValue(Root, "MenuStripItems/FormAverageOfDUTMeasurementsToolStripMenuItem", "Checked") = "True"
        SaveIQErrorsWithDUTs_Checked = GetMenuValue(Root, "MenuStripItems/SaveIQErrorsWithDUTs", "Checked") = "True"
        ' This option uses the opposite test, so a missing item or any text other than "False"
        ' leaves it on.
        CalculatesnpFilesFromwnp = GetMenuValue(Root, "MenuStripItems/CalculatesnpFilesFromwnp", "Checked") <> "False"
        myDocumentation = GetMenuValue(Root, "Controls/CalibrationEngineDescriptionTextBox", "ControlText")
        ' The experiment name, when there is one, goes on its own line ahead of the engine's
        ' description text.
        If Not myExperimentName = "" Then myDocumentation = "Experiment " & myExperimentName & vbCrLf & myDocumentation

        ' An archive carries the engine's menu (the CalibrationMenuTextBox): it is written back when the
        ' results directory has none.
        If InitializeMenu <= 0 AndAlso myCurrentCalibrationEngine.MenuNeeded Then
            ' Engine index 0 or -1 (StatistiCAL) keeps its menu as Initialize_Menu.scm; every
            ' other engine uses Initialize_Menu.txt in the same folder.
            Dim EngineMenu As String = ResultsDirectory_Text & "\Initialize\Initialize_Menu" & If(EngineIndex <= 0, ".scm", ".txt")
            Dim MenuText As String = GetMenuValue(Root, "Controls/CalibrationMenuTextBox", "ControlText")
            ' An existing menu file is never overwritten, so an engine menu edited in the results
            ' directory takes precedence over the copy stored in the archive.
            If MenuText <> "" AndAlso Not My.Computer.FileSystem.FileExists(EngineMenu) Then
                My.Computer.FileSystem.CreateDirectory(ResultsDirectory_Text & "\Initialize")
                My.Computer.FileSystem.WriteAllText(EngineMenu, MenuText, False)
            End If
        End If

        ' Both lists are always read in full. Which list the engine actually uses is decided later
        ' by UseStandards.
        ReadStandards(Root, "BeforeCalibration", DLLPath, BeforeCount, BeforeCalibrationModels, BeforeCalibrationModelNames, BeforeCalibrationStdTypes, BeforeCalibrationLengths, BeforeCalibrationMeasurements, BeforePort1Connection, BeforePort2Connection)
        ReadStandards(Root, "AfterCalibration", DLLPath, AfterCount, AfterCalibrationModels, AfterCalibrationModelNames, AfterCalibrationStdTypes, AfterCalibrationLengths, AfterCalibrationMeasurements, AfterPort1Connection, AfterPort2Connection)

        ' The DUTs: name, file and the measurement itself.
        Dim ListElem As XmlElement = Root.SelectSingleNode("Controls/DUTMeasurements")
        ' The arrays are sized to at least one slot. With no DUTs they hold a single Nothing entry
        ' rather than being Nothing.
        DUTCount = 0
        If ListElem IsNot Nothing Then DUTCount = CInt(Val(ListElem.GetAttribute("Count")))
        ReDim DUTMeasurements(Math.Max(DUTCount - 1, 0)), DUTMeasurementNames(Math.Max(DUTCount - 1, 0)), DUTMeasurementPaths(Math.Max(DUTCount - 1, 0)), DUTMeasurementDoc(Math.Max(DUTCount - 1, 0))
        For i As Integer = 0 To DUTCount - 1
            ' Items are found by their Index attribute rather than by their position in the
            ' document, so items stored out of order still end up in the right slots.
            Dim ItemElem As XmlElement = ListElem.SelectSingleNode("Item[@Index='" & i.ToString & "']")
            Dim SubElem As XmlElement = ListElem.SelectSingleNode("Item[@Index='" & i.ToString & "']/SubItem[@Index='1']")
            DUTMeasurementNames(i) = ItemElem.GetAttribute("Text")
            DUTMeasurementPaths(i) = SubElem.GetAttribute("Text")
            DUTMeasurementDoc(i) = DUTMeasurementPaths(i)
            ' The DUT measurement comes from SubItem 1. If that SubItem is missing, the slot stays
            ' Nothing.
            PickModelIfAny(SubElem, DUTMeasurements(i), DLLPath)
        Next

        ' The standards the engine works with.
        Dim Engine As Object = myCurrentCalibrationEngine
        ' The standards must be handed to the engine before the frequency search below, because
        ' that search reads Engine.myCalibrationMeasurements.
        UseStandards(0)
        ' The conventional-crosstalk item and the internal model are opposites. Only an explicit
        ' "False" switches the internal model on; a missing item leaves it off.
        Engine.InternalCrosstalkModel = GetMenuValue(Root, "MenuStripItems/UseConventionalCrosstalkModel", "Checked") = "False"

        ' The frequencies: those of the first measurement read from a file (DUTs first).
        Dim FrequencyList As RealMatrix = Nothing
        Dim Candidates As New List(Of Object)
        ' The DUTs are added first, so a DUT measurement file wins over a standard's file. Nothing
        ' entries fail the TypeOf test below and are skipped.
        If DUTMeasurements IsNot Nothing Then Candidates.AddRange(DUTMeasurements)
        If Engine.myCalibrationMeasurements IsNot Nothing Then Candidates.AddRange(CType(Engine.myCalibrationMeasurements, Object()))
        ' Only measurements read from files qualify. The frequency column is column 1 of the first
        ' such file's S-parameters.
        For Each Candidate As Object In Candidates
            If TypeOf Candidate Is FileMeasurementSupport Then
                FrequencyList = CType(Candidate, FileMeasurementSupport).getSParams().Vector(1)
                Exit For
            End If
        Next
        If IsNothing(FrequencyList.Rarray) Then
            ErrorReport = "No measurement file gives the frequencies of the calibration."
            Exit Sub
        End If

        ' A missing or non-numeric text box falls back to the default given here, for example 1.0
        ' for the real part of EpsEff.
        Dim EpsEffR As Double = ReadNumber(Root, "EpsEffR", 1.0)
        Dim EpsEffI As Double = ReadNumber(Root, "EpsEffI", 0.0)
        Dim Interpolation As Integer = CInt(Val(GetMenuValue(Root, "MenuStripComboBoxes/MagnitudePhaseInterpolationMethod", "SelectedIndex")))
        ' A SelectedIndex of -1, meaning no selection, is clamped to the first interpolation
        ' method.
        If Interpolation < 0 Then Interpolation = 0
        Dim SecondTier As Boolean = GetMenuValue(Root, "MenuStripItems/SecondtierCalibration", "Checked") = "True"
        ' Both calibrations in the uncertainty: the sensitivity run of the mechanism "AfterCalibration" and every
        ' other Monte-Carlo run use the after calibration's standards (MechanismList.BeforeAfterSwitch, RunCalibration).
        Dim BeforeAndAfter As Boolean = GetMenuValue(Root, "MenuStripItems/PerformBothBeforeAndAfterCalibrationsToolStripMenuItem", "Checked") = "True" And
            GetMenuValue(Root, "MenuStripItems/IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem", "Checked") = "True"
        ' Two lists are built with the same settings, differing only in the MonteCarlo flag. The
        ' True pass becomes MechanismListMC and the False pass becomes MechanismListCV.
        For Each MonteCarlo As Boolean In {True, False}
            Dim ML As New MechanismList(FrequencyList, EpsEffR, EpsEffI, MonteCarlo, myExperimentName, Interpolation, False, ReadNumber(Root, "ReferencePlaneTrans", 0.0), SecondTier,
                                       ReadNumber(Root, "FixtureLength1", 0.0), ReadNumber(Root, "FixtureLength2", 0.0), ReadNumber(Root, "EPS_TRACK_FREQ", 0.0), CInt(ReadNumber(Root, "EPS_NUMBER_FREQ", 5)), ReadNumber(Root, "SIGN_TOL", 0.001))
            ML.DLLPath = DLLPath
            ML.SaveDirectory = ResultsDirectory_Text
            ML.CalibrationEngineWillForceValues = Engine.WillForceValues
            ' The "AfterCalibration" name is added before the mechanisms are read from the XML, so
            ' it sits ahead of them in the list.
            If BeforeAndAfter Then ML.AddName("AfterCalibration")
            MechanismListModule.ExternalReadInMechanismsFromXML(Root, ML)
            ' When both calibrations are not in the uncertainty, the lock keeps the list on a
            ' single calibration.
            ML.BeforeAfterSwitchLock = Not BeforeAndAfter
            If MonteCarlo Then MechanismListMC = ML Else MechanismListCV = ML
        Next
        ' The capacitance per unit length of the lines, when one is given.
        PickModelIfAny(Root.SelectSingleNode("Controls/TLCapacitance/Item[@Index='0']/SubItem[@Index='1']"), TLCap, DLLPath)
        ' Switch and isolation terms from the standards of those types.
        For i As Integer = 0 To Engine.myCalibrationModels.Length - 1
            ' Ignore flags come from SetEngineStandards, so standards of type Ignore and standards
            ' without a measurement are skipped here too.
            If Engine.myIgnoreCalibrationModels(i) Then Continue For
            Select Case Engine.myCalibrationStdTypes(i)
                Case "Switch terms"
                    ' The measurement is read against MechanismListCV, and that one matrix is
                    ' assigned to both lists. If several standards have this type, the last one in
                    ' the list wins.
                    mySwitchTerms = Engine.myCalibrationMeasurements(i).getSParams(MechanismListCV)
                    MechanismListMC.SwitchTerms = mySwitchTerms
                    MechanismListCV.SwitchTerms = mySwitchTerms
                Case "Isolation standard"
                    Dim Isolation As RealMatrix = Engine.myCalibrationMeasurements(i).getSParams(MechanismListCV)
                    MechanismListMC.IsolationTerms = Isolation
                    MechanismListCV.IsolationTerms = Isolation
            End Select
        Next
        ' The capacitance model is evaluated separately for each list, because its value depends
        ' on the list it is given.
        If TLCap IsNot Nothing Then
            MechanismListMC.TLCapacitance = TLCap.MechanismValue(MechanismListMC)
            MechanismListCV.TLCapacitance = TLCap.MechanismValue(MechanismListCV)
        End If

        If InitializeMenu > 0 Then
            ' The engine prepares its menu against the sensitivity list, MechanismListCV. Value 1
            ' initializes the menu and value 2 re-opens it.
            Engine.InitializeMenu(ResultsDirectory_Text & "\Initialize", InitializeMenu, MechanismListCV)
        End If
    End Sub

    ''' <summary>
    ''' The engine's run for MechanismList1 with the standards of the calibration its BeforeAfterSwitch
    ''' names; the multiport engine (WaveMatrix) is also given the number of ports and the standards' port connections.
    ''' </summary>
    Public Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList)
        ' The engine's standards are replaced on every run, so the engine keeps whichever
        ' calibration's standards were handed to it last.
        Dim UseAfter As Boolean = UseStandards(MechanismList1.BeforeAfterSwitch)
        ' WaveMatrix's RunCalibration takes three extra arguments. The port connections must come
        ' from the same list, before or after, as the standards just handed to the engine.
        If TypeOf myCurrentCalibrationEngine Is CalEng_WaveMatrix Then
            myCurrentCalibrationEngine.RunCalibration(SimulationCount, myInitializeMenuFile, myRootPath, myFinalResultsPath, MechanismList1, NumberOfPorts,
                                                      If(UseAfter, AfterPort1Connection, BeforePort1Connection), If(UseAfter, AfterPort2Connection, BeforePort2Connection))
        Else
            myCurrentCalibrationEngine.RunCalibration(SimulationCount, myInitializeMenuFile, myRootPath, myFinalResultsPath, MechanismList1)
        End If
    End Sub

    ''' <summary>
    ''' Hands the engine the standards of the before calibration, or of the after calibration when
    ''' BeforeAfterSwitch is 1 or the before list is empty; True for the after calibration.
    ''' </summary>
    Private Function UseStandards(ByVal BeforeAfterSwitch As Integer) As Boolean
        ' Worked cases: BeforeCount 0 selects the after list even when that list is empty too;
        ' BeforeAfterSwitch 1 with AfterCount 0 keeps the before list.
        Dim UseAfter As Boolean = BeforeCount = 0 Or (BeforeAfterSwitch = 1 And AfterCount > 0)
        If UseAfter Then
            SetEngineStandards(myCurrentCalibrationEngine, AfterCount, AfterCalibrationModels, AfterCalibrationModelNames, AfterCalibrationStdTypes, AfterCalibrationLengths, AfterCalibrationMeasurements)
        Else
            SetEngineStandards(myCurrentCalibrationEngine, BeforeCount, BeforeCalibrationModels, BeforeCalibrationModelNames, BeforeCalibrationStdTypes, BeforeCalibrationLengths, BeforeCalibrationMeasurements)
        End If
        Return UseAfter
    End Function

    ''' <summary>
    ''' One list of standards: SubItems 1 definition, 2 standard type, 4 length, 6 measurement,
    ''' 7 and 8 the port connections.
    ''' </summary>
    Private Sub ReadStandards(ByVal Root As XmlElement, ByVal ListName As String, ByVal DLLPath As String, ByRef Count As Integer, ByRef Models() As Object, ByRef Names() As String,
                              ByRef StdTypes() As String, ByRef Lengths() As Object, ByRef Measurements() As Object, ByRef Port1() As Integer, ByRef Port2() As Integer)
        Dim ListElem As XmlElement = Root.SelectSingleNode("Controls/" & ListName)
        Count = 0
        If ListElem IsNot Nothing Then Count = CInt(Val(ListElem.GetAttribute("Count")))
        ' Last is never below 0, so the ByRef arrays always exist, with one empty slot when Count
        ' is 0.
        Dim Last As Integer = Math.Max(Count - 1, 0)
        ReDim Models(Last), Names(Last), StdTypes(Last), Lengths(Last), Measurements(Last), Port1(Last), Port2(Last)
        For i As Integer = 0 To Count - 1
            Dim Path As String = "Item[@Index='" & i.ToString & "']"
            Names(i) = CType(ListElem.SelectSingleNode(Path), XmlElement).GetAttribute("Text")
            StdTypes(i) = GetMenuValue(ListElem, Path & "/SubItem[@Index='2']", "Text")
            ' The SubItem numbers fix the menu's column layout: 1 is the definition, 4 the length
            ' and 6 the measurement. A missing SubItem leaves its slot Nothing.
            PickModelIfAny(ListElem.SelectSingleNode(Path & "/SubItem[@Index='1']"), Models(i), DLLPath)
            PickModelIfAny(ListElem.SelectSingleNode(Path & "/SubItem[@Index='4']"), Lengths(i), DLLPath)
            PickModelIfAny(ListElem.SelectSingleNode(Path & "/SubItem[@Index='6']"), Measurements(i), DLLPath)
            ' A missing port entry reads as 0 through Val of an empty string.
            Port1(i) = CInt(Val(GetMenuValue(ListElem, Path & "/SubItem[@Index='7']", "Text")))
            Port2(i) = CInt(Val(GetMenuValue(ListElem, Path & "/SubItem[@Index='8']", "Text")))
        Next
    End Sub

    ''' <summary>
    ''' A standard is left out when its type is Ignore or it has no measurement.
    ''' </summary>
    Private Shared Sub SetEngineStandards(ByVal Engine As Object, ByVal Count As Integer, ByVal Models() As Object, ByVal Names() As String, ByVal StdTypes() As String, ByVal Lengths() As Object, ByVal Measurements() As Object)
        Dim Ignore(Math.Max(Count - 1, 0)) As Boolean
        For i As Integer = 0 To Count - 1
            ' A standard is flagged here even though its arrays are still handed to the engine.
            ' Engines are expected to check myIgnoreCalibrationModels themselves, as CalEng_TSM
            ' does.
            Ignore(i) = StdTypes(i) = "Ignore" Or Measurements(i) Is Nothing
        Next
        ' Count 0 swaps the one-slot arrays made by ReadStandards for empty ones. That way loops
        ' such as CalEng_TSM's over myCalibrationModels.Count run zero times instead of meeting a
        ' Nothing entry.
        If Count = 0 Then
            Models = New Object() {} : Names = New String() {} : StdTypes = New String() {} : Lengths = New Object() {} : Measurements = New Object() {} : Ignore = New Boolean() {}
        End If
        ' The engine is given these arrays as they are. Any later change to them through the
        ' Before or After fields shows up in the engine as well.
        Engine.myCalibrationModels = Models
        Engine.myCalibrationModelNames = Names
        Engine.myCalibrationStdTypes = StdTypes
        Engine.myCalibrationLengths = Lengths
        Engine.myCalibrationMeasurements = Measurements
        Engine.myIgnoreCalibrationModels = Ignore
    End Sub

    Private Sub PickModelIfAny(ByVal SubElem As XmlElement, ByRef PickedModel As Object, ByVal DLLPath As String)
        ' When SubElem is missing, PickedModel keeps whatever value it already had.
        If SubElem IsNot Nothing Then PickModel(SubElem, PickedModel, DLLPath)
    End Sub

    Private Shared Function GetMenuValue(ByVal Root As XmlElement, ByVal XPath As String, ByVal Attribute As String) As String
        Dim Elem As XmlElement = Root.SelectSingleNode(XPath)
        ' Callers rely on this empty string: Val turns it into 0, and a comparison with "True"
        ' turns it into off.
        If Elem Is Nothing Then Return ""
        Return Elem.GetAttribute(Attribute)
    End Function

    Private Shared Function ReadNumber(ByVal Root As XmlElement, ByVal Name As String, ByVal DefaultValue As Double) As Double
        Dim Text As String = GetMenuValue(Root, "MenuStripTextBoxes/" & Name, "Text")
        ' Text that does not pass the numeric check, including an empty string, falls back to
        ' DefaultValue.
        If modComplexFunctions.IsNumericInternational(Text) Then Return modComplexFunctions.ValInternational(Text)
        Return DefaultValue
    End Function
End Class
