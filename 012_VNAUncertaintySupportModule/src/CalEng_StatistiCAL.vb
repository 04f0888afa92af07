' Drives an external two-port calibration solver through text menu files and pulls its solution
' back into the MechanismList. InitializeMenu writes a base menu, expands it into an editable menu
' and opens it. RunCalibration rebuilds a per-run menu from a saved template menu, hands it to the
' StatistiCAL_Plus_Cnt object kept in StCal, and reads the saved solution, switch terms and
' isolation terms back. CreateMenu is the shared step: it walks a template of a 57-line header
' plus 40 standard blocks of 51 lines, rewriting only lengths, type codes, file paths and, for a
' fresh menu, four per-standard flags. State carried from one run to the next lives in
' InitialModels, StCal, InternalCrosstalkModel and the MechanismList's SP1, SP2 and PreSolution,
' so each run depends on the one before it.
Imports Complex_Number_Class
Imports System.IO
Imports System.Windows.Forms

Public Class CalEng_StatistiCAL
    Inherits CalibrationEngine : Implements CalibrationEngine1

    ''' <summary>
    ''' Description of the Calibration Engine
    ''' </summary>
    Public Shared ReadOnly Property Description() As String()
        Get
            Return {"The the MultiLine TRL and Orthogonal-Distance Regression calibration engine supports the muliline TRL algorithm used in MultiCal, as well as more general ""mix-and-match"" calibration algorithms of StatistiCAL Plus. You must install StatistiCAL Plus on your system or you will not be able to call it up from the framework.", _
                    "", _
                    "You must initialize the menu with the ""Run>Initialize calibration engine and edit menu"" pull-down menu item on the front panel of the VNA Uncertainty Calculator before trying to run a calibration using StatistiCAL Plus. You must save the menu before exiting StatistiCAL Plus for the changes to take effect. It is also a good idea to test the menu you create to ensure convergence before trying to run the problem within the Uncertainty Framework.", _
                    "", _
                    "StatistiCAL Plus also has an extensive help file.", _
                    "", _
                    "Written by Alex Morgan"}
        End Get
    End Property

    ''' <summary>
    ''' Standard algorithms supported by this calibration engine.
    ''' </summary>
    ''' <value>StandardTypes = {"Thru", "Termination (S11&S22 known)","Fully known two port", "Line (gamma unknown)", "Reflect (S11=S22)", "Reciprocal (S12 unknown)", "Isolation standard", "Switch terms", "XTalk (S21=S12=0)", "XTalk (S21=S12<>0)"}</value>
    Public Shared ReadOnly Property StandardTypes() As String()
        Get
            ' These names must match the Case strings in CreateMenu character for character; a
            ' type name that matches none of them is written to the menu as code 0 with all four
            ' flags cleared.
            Return {"Thru", "Termination (S11&S22 known)", "Fully known two port", _
           "Line (gamma unknown)", "Reflect (S11=S22)", "Reciprocal (S12 unknown)", _
            "Isolation standard", "Switch terms", "XTalk (S21=S12=0)", "XTalk (S21=S12<>0)"}
        End Get
    End Property

    ''' <summary>
    ''' Read by index alongside StandardTypes: the two False entries line up with "Isolation
    ''' standard" and "Switch terms", and every other type takes a length.
    ''' </summary>
    Public Shared ReadOnly Property LengthNeeded() As Boolean()
        Get
            Return {True, True, True, True, True, True, False, False, True, True}
        End Get
    End Property

    ''' <summary>
    ''' One slot per menu block (indices 0 to 39, used as CalMeasurement - 1). It holds the
    ''' equivalent definition captured while MechanismList1.InitializeFlag was set, so later runs
    ''' can add the model's change since then to the thru, line and reflect measurements.
    ''' </summary>
    Dim InitialModels(39) As RealMatrix
    ''' <summary>
    ''' Created on the first RunCalibration and reused by every later run until CloseEngine quits
    ''' it.
    ''' </summary>
    Dim StCal As StatistiCAL_Plus.StatistiCAL_Plus_Cnt = Nothing

    ''' <summary>
    ''' True if we need a menu
    ''' </summary>
    ''' <value>MenuNeeded = True</value>
    Public Shared ReadOnly Property MenuNeeded() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' True if the calibration engine will force its values on the mechanism list. Indicates that standard definitions will be set to the standard, even if given.
    ''' </summary>
    ''' <value>WillForceValues = False</value>
    Public Shared ReadOnly Property WillForceValues() As Boolean
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' True if the calibration engine is a multiport algorithm.
    ''' </summary>
    ''' <value>AlgorithmIsMultiport = False</value>
    Public Shared ReadOnly Property AlgorithmIsMultiport() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True if the calibration engine is a wave algorithm.
    ''' </summary>
    ''' <value>AlgorithIsWaveRepresentation = False</value>
    Public Shared ReadOnly Property AlgorithIsWaveRepresentation() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True if the calibration engine assumes one port algorithms.
    ''' </summary>
    ''' <value>AlgorithmIsOneport = False</value>
    Public Shared ReadOnly Property AlgorithmIsOneport() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Builds the editable menu when asked to (InitializeMenu = 1) or when it does not exist yet,
    ''' and in both cases opens it afterwards. The base menu goes to StatistiCAL_Base_Menu.scm and
    ''' is then used as the template for Initialize_Menu.scm, with IsFromMe set so the per-standard
    ''' flags are filled in.
    ''' </summary>
    Public Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As Complex_Number_Class.MechanismList) Implements CalibrationEngine1.InitializeMenu
        If Not My.Computer.FileSystem.DirectoryExists(InitalizeDirectory) Then
            My.Computer.FileSystem.CreateDirectory(InitalizeDirectory)
        End If
        Dim InitalizeFile As String = InitalizeDirectory & "\Initialize_Menu.scm"
        ' Any other InitializeMenu value keeps an existing Initialize_Menu.scm, so edits the user
        ' saved in it survive the call.
        If InitializeMenu = 1 Or (Not My.Computer.FileSystem.FileExists(InitalizeFile)) Then
            Dim FileNameIn As String
            FileNameIn = InitalizeDirectory & "\StatistiCAL_Base_Menu.scm"
            CreateBaseMenu(FileNameIn, MechanismList1)
            CreateMenu(FileNameIn, InitalizeFile, InitalizeDirectory, MechanismList1, True)
        End If
        ' The .scm file itself is started, so the program associated with that extension opens it
        ' for editing; nothing here waits for it to close.
        Dim oProc As New Process
        oProc.StartInfo.FileName = InitalizeFile
        oProc.Start()
    End Sub

    ''' <summary>
    ''' Writes a complete blank menu from scratch: a 57-line header, then 40 identical empty
    ''' standard blocks of 51 lines each. CreateMenu relies on exactly this layout when it walks a
    ''' template.
    ''' </summary>
    Private Sub CreateBaseMenu(ByVal FileNameOut As String, ByRef MechanismList1 As MechanismList)
        ' StreamWriter with only a path overwrites any existing file.
        Dim StreamWriteMenu As New IO.StreamWriter(FileNameOut)
        Dim MyLine As String = " 1"
        ' The first header line is " 2" when SecondtierCalibration is set and " 1" otherwise.
        If MechanismList1.SecondtierCalibration Then
            MyLine = " 2"
        End If
        StreamWriteMenu.WriteLine(MyLine)

        ' Same 1e10 scaling that CreateMenu applies when it rewrites this line, so the base menu
        ' and every derived menu hold the capacitance in the same units.
        StreamWriteMenu.WriteLine((MechanismList1.TLCapacitance * 10000000000.0).ToString)

        Dim OffsetLength As Double
        Dim OffsetDelay As Double ' in ps
        ' Fixture length times 0.01 over the speed of light, times 1e12, gives the delay in
        ' picoseconds. For example, a FixtureLength1 of 3 gives 0.03 / 299792458 * 1e12, about
        ' 100.07 ps.
        OffsetLength = MechanismList1.FixtureLength1 * 0.01 / 299792458 * 1000000000000.0 ' In ps
        ' Phase in degrees of that delay at the first listed frequency, with the 1e9 factor
        ' treating the frequency as GHz. With a length of 3 and a first frequency of 1, this is
        ' -360 * 1e9 * 0.03 / 299792458, about -36.0.
        OffsetDelay = -360 * MechanismList1.FrequencyList.Element(1, 1) * 1000000000.0 * MechanismList1.FixtureLength1 * 0.01 / 299792458
        ' The same delay and phase pair is written twice on the line, for both positions of that
        ' fixture.
        MyLine = "0 0 0 1 " & OffsetDelay.ToString & " " & OffsetLength.ToString & " 1 " & OffsetDelay.ToString & " " & OffsetLength.ToString & " 0 0 0"
        StreamWriteMenu.WriteLine(MyLine)
        ' Repeats the previous two steps for the second fixture, giving the fourth header line.
        OffsetLength = MechanismList1.FixtureLength2 * 0.01 / 299792458 * 1000000000000.0 ' In ps
        OffsetDelay = -360 * MechanismList1.FrequencyList.Element(1, 1) * 1000000000.0 * MechanismList1.FixtureLength2 * 0.01 / 299792458
        MyLine = "0 0 0 1 " & OffsetDelay.ToString & " " & OffsetLength.ToString & " 1 " & OffsetDelay.ToString & " " & OffsetLength.ToString & " 0 0 0"
        StreamWriteMenu.WriteLine(MyLine)
        MyLine = ""
        ' A zero real part leaves this header line blank, so no effective permittivity is written.
        If Not MechanismList1.EpsEffR = 0 Then
            MyLine = MechanismList1.EpsEffR.ToString & " " & MechanismList1.EpsEffI.ToString
        End If
        StreamWriteMenu.WriteLine(MyLine)

        '2 = Use line defintions only
        '3 = Use line and reflect definitions only
        '8 = use line, reflect and isolation definitions
        '9 = Use line, reflect, isolation, switch terms and external switches
        StreamWriteMenu.WriteLine(" 3")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine((0.1).ToString)
        StreamWriteMenu.WriteLine((-1.0).ToString)
        StreamWriteMenu.WriteLine(" 1000")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("1 0 0")
        StreamWriteMenu.WriteLine((0.01).ToString)
        StreamWriteMenu.WriteLine("Base menu for Uncertainty Calculator")
        StreamWriteMenu.WriteLine((1.0).ToString)
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine("010024")
        StreamWriteMenu.WriteLine("")
        StreamWriteMenu.WriteLine((0.02).ToString)
        StreamWriteMenu.WriteLine(" 0")
        MyLine = MechanismList1.ReferencePlaneTranslation.ToString
        StreamWriteMenu.WriteLine(MyLine)
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        StreamWriteMenu.WriteLine(" 0")
        ' Each pass writes one empty standard block of 51 lines. CreateMenu consumes a block as an
        ' 11-line head followed by 40 lines it copies through unchanged.
        For I = 1 To 40
            StreamWriteMenu.WriteLine("0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine("")
            StreamWriteMenu.WriteLine("")
            StreamWriteMenu.WriteLine("")
            StreamWriteMenu.WriteLine("")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 50")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 50")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 50")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 50")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
            StreamWriteMenu.WriteLine(" 0")
        Next
        ' The header gives 57 lines and the blocks give 40 * 51 = 2040, for 2097 in total.
        StreamWriteMenu.Close()
    End Sub

    ''' <summary>
    ''' Copies FileNameIn to FileNameOut line by line and substitutes current values on the way. It
    ''' keeps StreamWriteLine as a cursor into MenuArray, and every branch must advance it by the
    ''' same amount the base layout uses (11 lines in each block head, then 40), or every later
    ''' field shifts. When IsFromMe is False, the four flag lines of each block come from the
    ''' template, so settings the user saved in the editor are kept.
    ''' </summary>
    Private Sub CreateMenu(ByVal FileNameIn As String, ByVal FileNameOut As String, ByVal myRootPath As String, ByVal MechanismList1 As Complex_Number_Class.MechanismList, Optional ByVal IsFromMe As Boolean = False)
        Dim LineFound As Boolean = False
        Dim SwitchTermsFound As Boolean = False
        Dim ReflectFound As Boolean = False
        Dim CalibrationNotesArray(3) As String
        Dim StreamWriteMenu As IO.StreamWriter
        Dim I, StreamWriteLine As Integer
        Dim MyLine As String
        StreamWriteLine = 0
        Dim MenuArray(2097) As String
        Dim ValueFound As Double
        ' Reads a fixed 2098 lines. Past the end of a shorter file, ReadLine returns Nothing, and
        ' writing Nothing later produces an empty line.
        Dim StreamReadMenu As New IO.StreamReader(FileNameIn)
        For I = 0 To 2097
            MenuArray(I) = StreamReadMenu.ReadLine
        Next
        StreamReadMenu.Close()
        If My.Computer.FileSystem.FileExists(FileNameOut) Then
            ' An existing output file is deleted (Mono's My.Computer.FileSystem.DeleteFile, with its
            ' recycle bin, fails on it).
            System.IO.File.Delete(FileNameOut)
        End If
        StreamWriteMenu = New IO.StreamWriter(FileNameOut)
        'Line 0
        MyLine = MenuArray(StreamWriteLine)
        StreamWriteLine += 1
        StreamWriteMenu.WriteLine(MyLine)
        'Line 1
        MyLine = MenuArray(StreamWriteLine)
        StreamWriteLine += 1
        ValueFound = MechanismList1.TLCapacitance
        ValueFound *= 10000000000.0
        MyLine = ValueFound.ToString
        StreamWriteMenu.WriteLine(MyLine)

        Dim TString As String
        'Line 2
        MyLine = MenuArray(StreamWriteLine)
        StreamWriteLine += 1
        TString = MechanismList1.SP1
        If TString <> "" Then
            MyLine = TString
        End If
        StreamWriteMenu.WriteLine(MyLine)
        'Line 3
        MyLine = MenuArray(StreamWriteLine)
        StreamWriteLine += 1
        TString = MechanismList1.SP2
        If TString <> "" Then
            MyLine = TString
        End If
        StreamWriteMenu.WriteLine(MyLine)
        For I = 5 To 57
            MyLine = MenuArray(StreamWriteLine)
            StreamWriteLine += 1
            StreamWriteMenu.WriteLine(MyLine)
        Next

        ' One pass per menu block. A block is filled only if its slot has a calibration model and
        ' a measurement; slot 40 can instead receive dummy switch terms; any other block is copied
        ' through.
        For CalMeasurement = 1 To 40
            Dim ExcludeModel As Boolean = False
            If CalMeasurement <= myCalibrationModels.Count Then
                ' Despite its name, ExcludeModel is True when a measurement is present, which is
                ' the case that gets the block filled.
                ExcludeModel = Not IsNothing(myCalibrationMeasurements(CalMeasurement - 1))
            End If
            If CalMeasurement <= myCalibrationModels.Count And ExcludeModel Then
                If Not myCalibrationLengths(CalMeasurement - 1) Is Nothing Then
                    ' Uses the standard's length scaled by 100 when one is defined; otherwise the
                    ' template's length line is kept.
                    MyLine = (100.0 * myCalibrationLengths(CalMeasurement - 1).MechanismValue(MechanismList1)).ToString
                Else
                    MyLine = MenuArray(StreamWriteLine)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                StreamWriteLine += 1

                ' Each case writes the solver's type code, with "0" when the standard is marked
                ' ignored. It also sets ReflectFound, meaning a definition file is written for the
                ' standard, and fills the four flag values used below when IsFromMe is set.
                Select Case myCalibrationStdTypes(CalMeasurement - 1)
                    Case "Thru"
                        MyLine = "1"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = False
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "1"
                        CalibrationNotesArray(2) = "0"
                        CalibrationNotesArray(3) = "1"
                    Case "Line (gamma unknown)"
                        MyLine = "2"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = False
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "1"
                        CalibrationNotesArray(2) = "0"
                        CalibrationNotesArray(3) = "1"
                    Case "Reflect (S11=S22)"
                        MyLine = "3"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = True
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "1"
                        CalibrationNotesArray(2) = "1"
                        CalibrationNotesArray(3) = "0"
                    Case "Termination (S11&S22 known)"
                        MyLine = "4"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = True
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "1"
                        CalibrationNotesArray(2) = "1"
                        CalibrationNotesArray(3) = "1"
                    Case "Reciprocal (S12 unknown)"
                        MyLine = "5"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = True
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "1"
                        CalibrationNotesArray(2) = "1"
                        CalibrationNotesArray(3) = "0"
                    Case "Fully known two port"
                        MyLine = "6"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = True
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "1"
                        CalibrationNotesArray(2) = "1"
                        CalibrationNotesArray(3) = "1"
                    Case "Isolation standard"
                        MyLine = "10"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = False
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "0"
                        CalibrationNotesArray(2) = "0"
                        CalibrationNotesArray(3) = "0"
                    Case "Switch terms"
                        MyLine = "11"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = False
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "0"
                        CalibrationNotesArray(2) = "0"
                        CalibrationNotesArray(3) = "0"
                        ' Remembers that the user supplied switch terms, so slot 40 does not get
                        ' the dummy ones.
                        SwitchTermsFound = True
                    Case "XTalk (S21=S12=0)"
                        MyLine = "12"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = False
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "0"
                        CalibrationNotesArray(2) = "1"
                        CalibrationNotesArray(3) = "1"
                    Case "XTalk (S21=S12<>0)"
                        MyLine = "13"
                        If myIgnoreCalibrationModels(CalMeasurement - 1) Then
                            MyLine = "0"
                        End If
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = True
                        CalibrationNotesArray(0) = "1"
                        CalibrationNotesArray(1) = "0"
                        CalibrationNotesArray(2) = "1"
                        CalibrationNotesArray(3) = "1"
                    ' An unrecognised type is written as code 0 whether or not it is ignored, and
                    ' every flag is cleared.
                    Case Else
                        MyLine = "0"
                        StreamWriteLine += 1
                        StreamWriteMenu.WriteLine(MyLine)
                        ReflectFound = False
                        CalibrationNotesArray(0) = "0"
                        CalibrationNotesArray(1) = "0"
                        CalibrationNotesArray(2) = "0"
                        CalibrationNotesArray(3) = "0"
                End Select
                ' For example, a model named Thru1 in slot 3 gives myRootPath\Thru1_Meas3.s2p.
                Dim CalAddressTotal As String = myRootPath & "\" & myCalibrationModelNames(CalMeasurement - 1) & "_Meas" & CalMeasurement.ToString & ".s2p"
                Dim RealMeas As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                Dim MeasError As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                ' Setting the frequency column and initialising as S-parameters before Fill gives
                ' the written file a proper .s2p layout even when the measurement is converted.
                MeasError.Vector(1) = (MechanismList1.FrequencyList)
                MeasError.InitializeAsSParams()
                RealMeas = myCalibrationMeasurements(CalMeasurement - 1).getSParams(MechanismList1)
                Select Case RealMeas.DataType
                    Case ".s2p", ".raw", ".nrm", ".txt"
                        MeasError.Fill(RealMeas)
                        MeasError.DataType = ".s2p"
                    ' Wave-parameter data is converted to S-parameters first. LineFound then turns
                    ' on the dummy switch-terms block at slot 40, unless the user supplied switch
                    ' terms.
                    Case ".w2p"
                        MeasError.Fill(RealMeas.WnP_to_SnP())
                        LineFound = True
                    Case Else
                        ' Other data types are still filled and written. The fatal flag is how the
                        ' caller learns that the result is unusable.
                        MechanismList1.ErrorReport = "CalEng_StatistiCAL:CreateMenu: Only .s2p and .w2p StatistiCAL definition files supported."
                        MechanismList1.FatalError = True
                        MeasError.Fill(RealMeas)
                End Select
                ' MyLine still holds the type code written above, so only thru, line and reflect
                ' standards that are not ignored come here.
                If MyLine = "1" Or MyLine = "2" Or MyLine = "3" Then
                    If MechanismList1.InitializeFlag Then
                        ' Captured only while InitializeFlag is set. Later runs need this entry,
                        ' because it is subtracted below.
                        InitialModels(CalMeasurement - 1) = EquivalentDefinition(myCalibrationModels(CalMeasurement - 1), MechanismList1, -1, -1)
                    End If
                    ' The measurement is corrected with the current error model, the change in the
                    ' standard's definition since initialisation is added, and the result is
                    ' uncorrected again. The written measurement then carries that model change:
                    ' an unchanged definition adds zero and gives back the measurement.
                    MeasError.Calibrate(MechanismList1, InternalCrosstalkModel)
                    Dim CalibratedMeas As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                    CalibratedMeas = (MeasError + (EquivalentDefinition(myCalibrationModels(CalMeasurement - 1), MechanismList1, -1, -1) - InitialModels(CalMeasurement - 1)))
                    CalibratedMeas.Vector(1) = MechanismList1.FrequencyList
                    CalibratedMeas.DataType = ".s2p"
                    MeasError = CalibratedMeas
                    MeasError.UnCalibrate(MechanismList1, InternalCrosstalkModel)
                End If
                ' The path of the file just written goes into the block in place of the template's
                ' measurement path.
                MeasError.Write(CalAddressTotal, Nothing)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(CalAddressTotal)
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)

                ' When a definition is needed, the standard's equivalent definition goes into a
                ' _Def<n>.s2p file and its path replaces the template line. Otherwise the
                ' template's line passes through.
                If ReflectFound Then
                    CalAddressTotal = myRootPath & "\" & myCalibrationModelNames(CalMeasurement - 1) & "_Def" & CalMeasurement.ToString & ".s2p"
                    MeasError = EquivalentDefinition(myCalibrationModels(CalMeasurement - 1), MechanismList1, -1, -1)
                    MeasError.Write(CalAddressTotal, Nothing)
                    StreamWriteLine += 1
                    StreamWriteMenu.WriteLine(CalAddressTotal)
                Else
                    MyLine = MenuArray(StreamWriteLine)
                    StreamWriteLine += 1
                    StreamWriteMenu.WriteLine(MyLine)
                End If

                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)

                'Line 0
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                ' This write and the next three put the standard's four flags into a freshly
                ' initialised menu. On a run, the template values are kept.
                If IsFromMe Then
                    MyLine = CalibrationNotesArray(0)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                'Line 1
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                If IsFromMe Then
                    MyLine = CalibrationNotesArray(1)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                'Line 2
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                If IsFromMe Then
                    MyLine = CalibrationNotesArray(2)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                'Line 3
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                If IsFromMe Then
                    MyLine = CalibrationNotesArray(3)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                'Line 4
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)
            ElseIf CalMeasurement = 40 And LineFound And Not SwitchTermsFound Then
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteMenu.WriteLine(MyLine)
                StreamWriteLine += 1
                MyLine = "11"
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)
                ReflectFound = False
                CalibrationNotesArray(0) = "1"
                CalibrationNotesArray(1) = "0"
                CalibrationNotesArray(2) = "0"
                CalibrationNotesArray(3) = "0"
                ' Written into myRootPath, for example myRootPath\DummySwitch_Meas40.s2p.
                Dim TempString As String = myRootPath & "\DummySwitch_Meas" & CalMeasurement.ToString & ".s2p"
                Dim RealMeas As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                RealMeas.Vector(1) = MechanismList1.FrequencyList
                RealMeas.Write(TempString, Nothing)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(TempString)

                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)

                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)

                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)

                'Line 0
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                If IsFromMe Then
                    MyLine = CalibrationNotesArray(0)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                'Line 1
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                If IsFromMe Then
                    MyLine = CalibrationNotesArray(1)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                'Line 2
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                If IsFromMe Then
                    MyLine = CalibrationNotesArray(2)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                'Line 3
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                If IsFromMe Then
                    MyLine = CalibrationNotesArray(3)
                End If
                StreamWriteMenu.WriteLine(MyLine)
                'Line 4
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)
            Else
                ' An unused slot copies its 11-line head from the template unchanged.
                For I = 1 To 11
                    MyLine = MenuArray(StreamWriteLine)
                    StreamWriteLine += 1
                    StreamWriteMenu.WriteLine(MyLine)
                Next
            End If
            ' The remaining 40 lines of every block are copied through untouched in all three
            ' branches.
            For I = 1 To 40
                MyLine = MenuArray(StreamWriteLine)
                StreamWriteLine += 1
                StreamWriteMenu.WriteLine(MyLine)
            Next
        Next
        StreamWriteMenu.Close()
    End Sub

    ''' <summary>
    ''' Runs only if RunCalibration has created the solver. The two collect-and-wait passes let
    ''' finalizers drop any remaining references before the final COM release.
    ''' </summary>
    Sub CloseEngine() Implements CalibrationEngine1.CloseEngine
        If Not StCal Is Nothing Then
            StCal.HideStatistiCAL()
            StCal.QuitStatistiCAL()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            ' Only a COM object has a reference to release (the stand-in in stubs/ has none).
            If System.Runtime.InteropServices.Marshal.IsComObject(StCal) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(StCal)
        End If
    End Sub


    ''' <summary>
    ''' One pass of the calibration. It builds a numbered menu from myInitializeMenuFile, runs the
    ''' solver on it, and stores the switch terms, isolation terms, effective-permittivity columns
    ''' and four-port error model in MechanismList1. Errors are reported through MsgBox and
    ''' MechanismList1's ErrorReport and FatalError rather than thrown.
    ''' </summary>
    Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As Complex_Number_Class.MechanismList) Implements CalibrationEngine1.RunCalibration
        Dim MenuFileI As String
        Dim MenuFileO As String
        Dim MyNow As DateTime
        Dim SolutionLocation As String
        Dim SwitchTermsLocation, IsolationTermsLocation As String
        Dim FourPortLocation As String
        Dim FivePortLocation As String

        If Not My.Computer.FileSystem.DirectoryExists(myRootPath) Then
            My.Computer.FileSystem.CreateDirectory(myRootPath)
        End If

        MenuFileI = myRootPath & "\StatistiCAL_Menu.scm"
        ' For example, SimulationCount 7 gives StatistiCAL_Menu_7.scm, so each run keeps its own
        ' menu file.
        MenuFileO = myRootPath & "\StatistiCAL_Menu_" & SimulationCount.ToString & ".scm"

        SolutionLocation = myFinalResultsPath & "\Solution_tmp.txt"
        SwitchTermsLocation = myFinalResultsPath & "\SwitchTerms_tmp.txt"
        IsolationTermsLocation = myFinalResultsPath & "\IsolationTerms_tmp.txt"
        FourPortLocation = myFinalResultsPath & "\Solution_tmp.s4p"
        FivePortLocation = myFinalResultsPath & "\EPSr_tmp.complex"
        Dim HaveError As Boolean = False
        MyNow = Now

        ' Called without IsFromMe, so the flag lines of the template menu are kept.
        CreateMenu(myInitializeMenuFile, MenuFileO, myRootPath, MechanismList1)

        Dim SolutionArray, ErrorCoefficientTermsArray, FourPortSolutionArray As RealMatrix
        Dim LineString As System.IO.StreamReader

        Try
            ' The solver is created and shown only once. Later runs reuse it, with the settings
            ' made by OutOfFocusWhileCalculating.
            If StCal Is Nothing Then
                StCal = New StatistiCAL_Plus.StatistiCAL_Plus_Cnt

                StCal.ShowStatistiCAL()
                StCal.OutOfFocusWhileCalculating()
            End If
            Application.DoEvents()
            If Not My.Computer.FileSystem.FileExists(MenuFileI) Then
                Application.DoEvents()
            End If
            MyNow = Now

            ' Waits one second while still pumping window messages, so the form stays responsive
            ' before the menu is handed over.
            Do While Now.Subtract(MyNow).TotalSeconds < 1.0
                Application.DoEvents()
            Loop
            ' StatistiCAL_Menu.scm is overwritten with this run's menu. It is the file decoded at
            ' the end of this method.
            My.Computer.FileSystem.CopyFile(MenuFileO, MenuFileI, True)
            StCal.OpenMenu(MenuFileO)
            ' A failed step is recorded, but the sequence continues through the remaining solver
            ' calls. HaveError only skips the post-processing after the Try block.
            If Not StCal.Successful Then
                MsgBox("StatistiCAL file read error", MsgBoxStyle.Exclamation)
                MechanismList1.ErrorReport = "StatistiCAL file read error"
                MechanismList1.FatalError = True
                HaveError = True
            End If
            StCal.CalibrateData()
            If Not StCal.Successful Then
                MsgBox("StatistiCAL calculation error", MsgBoxStyle.Exclamation)
                MechanismList1.ErrorReport = "StatistiCAL calculation error"
                MechanismList1.FatalError = True
                HaveError = True
            End If
            StCal.SaveSolutionVectorToFile(SolutionLocation)
            If Not StCal.Successful Then
                MsgBox("StatistiCAL Solution file save error", MsgBoxStyle.Exclamation)
                MechanismList1.ErrorReport = "StatistiCAL Solution file save error"
                MechanismList1.FatalError = True
                HaveError = True
            End If
            StCal.SaveSwitchTermsToFile(SwitchTermsLocation)
            If Not StCal.Successful Then
                MsgBox("StatistiCAL Switch Term file save error", MsgBoxStyle.Exclamation)
                MechanismList1.ErrorReport = "StatistiCAL Switch Term file save error"
                MechanismList1.FatalError = True
                HaveError = True
            End If
            ' The switch terms are read into MechanismList1 even when saving them was reported as
            ' failed.
            Dim STermsTemp As New RealMatrix(1, 1, "")
            STermsTemp.Read(SwitchTermsLocation, Nothing)
            MechanismList1.SwitchTerms = STermsTemp

            StCal.SaveIsolationTermsToFile(IsolationTermsLocation)
            If Not StCal.Successful Then
                MsgBox("StatistiCAL Isolation Term file save error", MsgBoxStyle.Exclamation)
                MechanismList1.ErrorReport = "StatistiCAL Isolation Term file save error"
                MechanismList1.FatalError = True
                HaveError = True
            End If
            Dim ITermsTemp As New RealMatrix(1, 1, "")
            ITermsTemp.Read(IsolationTermsLocation, Nothing)
            MechanismList1.IsolationTerms = ITermsTemp
            MyNow = Now
            ' A short pause that keeps pumping messages after the last save.
            Do While Now.Subtract(MyNow).TotalSeconds < 0.2
                Application.DoEvents()
            Loop
        Catch ex As Exception
            MsgBox("Fatal error on call to StatistiCAL: " & ex.ToString, MsgBoxStyle.Critical, "Calibration Engine")
            MsgBox("Check that latest StatstiCAL version is installed.", MsgBoxStyle.Exclamation, "Calibration Engine")
            MechanismList1.ErrorReport = "Fatal error on call to StatistiCAL: " & ex.ToString
            MechanismList1.FatalError = True
            Exit Sub
        End Try
        If Not HaveError Then
            ' The solution file is read into 41 columns. Column 1 and columns 16 and 17 are stored
            ' as EpsEff, one row per frequency.
            SolutionArray = New RealMatrix(MechanismList1.FrequencyList.NRows, 41, ".solution")
            Read(SolutionArray, SolutionLocation, Nothing, True)
            ErrorCoefficientTermsArray = New RealMatrix(MechanismList1.FrequencyList.NRows, 3, "")
            ErrorCoefficientTermsArray.Vector(1) = (SolutionArray.Vector(1))
            ErrorCoefficientTermsArray.Vector(2) = (SolutionArray.Vector(16))
            ErrorCoefficientTermsArray.Vector(3) = (SolutionArray.Vector(17))
            MechanismList1.EpsEff = ErrorCoefficientTermsArray

            FourPortSolutionArray = New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
            ' The four-port error model is filled straight from the same solution file.
            FourPortSolutionArray.Read4x4SEfromSolutionVector(SolutionLocation)

            If MechanismList1.PreSolutionFlag Then
                Dim TheSP1 As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                Dim TheSolutionArray As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 41, ".solution")
                Read(TheSolutionArray, SolutionLocation, Nothing, True)
                TheSP1.Vector(1) = (TheSolutionArray.Vector(1))
                TheSP1.Vector(2) = (TheSolutionArray.Vector(2))
                TheSP1.Vector(3) = (TheSolutionArray.Vector(3))
                TheSP1.Vector(8) = (TheSolutionArray.Vector(4))
                TheSP1.Vector(9) = (TheSolutionArray.Vector(5))
                ' The same solution pair fills columns 4 to 5 and 6 to 7 of each written file.
                TheSP1.Vector(4) = (TheSolutionArray.Vector(6))
                TheSP1.Vector(5) = (TheSolutionArray.Vector(7))
                TheSP1.Vector(6) = (TheSolutionArray.Vector(6))
                TheSP1.Vector(7) = (TheSolutionArray.Vector(7))
                Write(TheSP1, myFinalResultsPath & "\SP1.txt", Nothing)
                TheSP1.Vector(2) = (TheSolutionArray.Vector(8))
                TheSP1.Vector(3) = (TheSolutionArray.Vector(9))
                TheSP1.Vector(8) = (TheSolutionArray.Vector(10))
                TheSP1.Vector(9) = (TheSolutionArray.Vector(11))
                TheSP1.Vector(4) = (TheSolutionArray.Vector(12))
                TheSP1.Vector(5) = (TheSolutionArray.Vector(13))
                TheSP1.Vector(6) = (TheSolutionArray.Vector(12))
                TheSP1.Vector(7) = (TheSolutionArray.Vector(13))
                Write(TheSP1, myFinalResultsPath & "\SP2.txt", Nothing)
                MechanismList1.SP1 = myFinalResultsPath & "\SP1.txt"
                MechanismList1.SP2 = myFinalResultsPath & "\SP2.txt"
            Else
                ' The new error model is aligned with the previous run's PreSolution, one
                ' frequency at a time. Their column 6 to 7 complex values are compared, and when
                ' the ratio has a negative real part, columns 6 to 9, 14 to 21 and 26 to 29 of the
                ' new model are negated. For example, new (-0.5, 0.1) against previous (0.5, -0.1)
                ' gives a ratio of -1, so the signs are flipped.
                Dim ForwardS4 As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
                Dim PreResultS4 As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
                ForwardS4.Fill(FourPortSolutionArray)
                PreResultS4.Fill(MechanismList1.PreSolution)
                For I = 1 To MechanismList1.FrequencyList.NRows
                    Dim ReflectRatio As Complex_Number_Class.Complex
                    Dim ForwardToss As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(ForwardS4.Element(I, 6), ForwardS4.Element(I, 7))
                    Dim PreResult As Complex_Number_Class.Complex = New Complex_Number_Class.Complex(PreResultS4.Element(I, 6), PreResultS4.Element(I, 7))
                    ReflectRatio = ForwardToss / PreResult
                    If ReflectRatio.Re < 0 Then
                        ForwardS4.Element(I, 6) = -ForwardS4.Element(I, 6)
                        ForwardS4.Element(I, 7) = -ForwardS4.Element(I, 7)
                        ForwardS4.Element(I, 8) = -ForwardS4.Element(I, 8)
                        ForwardS4.Element(I, 9) = -ForwardS4.Element(I, 9)
                        ForwardS4.Element(I, 14) = -ForwardS4.Element(I, 14)
                        ForwardS4.Element(I, 15) = -ForwardS4.Element(I, 15)
                        ForwardS4.Element(I, 16) = -ForwardS4.Element(I, 16)
                        ForwardS4.Element(I, 17) = -ForwardS4.Element(I, 17)
                        ForwardS4.Element(I, 18) = -ForwardS4.Element(I, 18)
                        ForwardS4.Element(I, 19) = -ForwardS4.Element(I, 19)
                        ForwardS4.Element(I, 20) = -ForwardS4.Element(I, 20)
                        ForwardS4.Element(I, 21) = -ForwardS4.Element(I, 21)
                        ForwardS4.Element(I, 26) = -ForwardS4.Element(I, 26)
                        ForwardS4.Element(I, 27) = -ForwardS4.Element(I, 27)
                        ForwardS4.Element(I, 28) = -ForwardS4.Element(I, 28)
                        ForwardS4.Element(I, 29) = -ForwardS4.Element(I, 29)
                    End If
                Next
                FourPortSolutionArray.Fill(ForwardS4)
            End If
            ' The result becomes the reference for the next run's sign comparison.
            MechanismList1.PreSolution = FourPortSolutionArray

            LineString = New IO.StreamReader(MenuFileI)
            Dim Level As String = ""
            Dim Result As Double
            ' After the loop, Level holds the 30th line of the menu just run.
            For iLine = 1 To 30
                Level = LineString.ReadLine()
            Next
            LineString.Close()
            ' The number is read as decimal place flags, subtracting each power of ten once from
            ' 1000000 down to 1. Only the thousands place is acted on, and it turns on
            ' InternalCrosstalkModel for the Calibrate and UnCalibrate calls in later CreateMenu
            ' runs. For example, 1000 sets it and 10110 does not.
            If IsNumericInternational(Level) Then
                Result = ValInternational(Level)
                If Result >= 1000000 Then
                    Result -= 1000000
                End If
                If Result >= 100000 Then
                    Result -= 100000
                End If
                If Result >= 10000 Then
                    Result -= 10000
                End If
                If Result >= 1000 Then
                    Result -= 1000
                    ' Only ever set True here, never cleared, so once a menu turns the crosstalk
                    ' model on it stays on for this engine instance.
                    InternalCrosstalkModel = True
                End If
                If Result >= 100 Then
                    Result -= 100
                End If
                If Result >= 10 Then
                    Result -= 10
                End If
                If Result >= 1 Then
                    Result -= 1
                End If
            End If
        End If

    End Sub

End Class
