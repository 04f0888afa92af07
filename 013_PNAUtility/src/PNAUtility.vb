' Wraps one network analyzer driver (E8364X) and two electronic-calibration DLLs for use by form
' code. The constructor checks and stores the connection, averaging, timeout, calibration and
' debug settings; no other member assigns these fields. Every instrument call builds a fresh
' E8364X from the stored address. MeasurePNADataSegment sets correction on the stored channel,
' calls ECalSet if a state is given, then saves data. ECalSet reports a failed state switch by
' returning the ECalStateNotSetID text through its ByRef ID argument, and MeasurePNADataSegment
' checks for it. Two debug flags replace instrument or DLL work with message boxes and dummy data.
Imports E8364C_Driver
Imports System.Text.UTF8Encoding

''' <summary>
''' Holds settings only; each method opens its own driver object, so callers may use the methods in
''' any order once the instance is built.
''' </summary>
Public Class PNAUtility
    ''' <summary>
    ''' Connection string handed to every E8364X. It keeps the plain "16" if the constructor gets a
    ''' selection index outside -1 to 1 or a negative numeric address.
    ''' </summary>
    Private myGPIBAddress As String = "16"
    ''' <summary>
    ''' Averaging count as text, passed unchanged to SavePELSALIOData; stays "1" unless the
    ''' constructor gets a positive number.
    ''' </summary>
    Private myGPIBAverages As String = "1"
    ''' <summary>
    ''' When True, instrument calls are skipped and message boxes or fixed strings take their place;
    ''' ECal switching is governed separately by myDebugECalOn.
    ''' </summary>
    Private myDebugOn As Boolean = False
    Private myDebugECalOn As Boolean = False
    ''' <summary>
    ''' Timeout handed to SavePELSALIOData; -1 is kept unless a positive value is given.
    ''' </summary>
    Private myGPIB_TO As Integer = -1
    ''' <summary>
    ''' Chooses between CORR ON and CORR OFF in MeasurePNADataSegment.
    ''' </summary>
    Private myCorrectionON As Boolean = False
    ''' <summary>
    ''' Channel number placed after SENS in the correction command, e.g. 2 gives "SENS2:CORR ON".
    ''' </summary>
    Private myCalSet As Integer = 1
    ''' <summary>
    ''' A non-blank value sends ECalSet down the DLL path and is also matched against the CheckSum
    ''' of the module serial number; blank uses the analyzer query path.
    ''' </summary>
    Private myECode As String = ""
    ''' <summary>
    ''' Picks which of the four lookup tables (0 to 3) ECalSet uses to turn a "device,port" text
    ''' into a state number.
    ''' </summary>
    Private myECalModuleType As Integer = 1
    ''' <summary>
    ''' Sentinel written to ECal_IDN when SetState fails; MeasurePNADataSegment compares against
    ''' this exact text, so both sides must keep using the constant.
    ''' </summary>
    Private Const ECalStateNotSetID As String = "Failed to set e-cal state."
    ''' <summary>
    ''' The "#2" alias imports the DLL entry by ordinal rather than by name. ECalSet calls it with
    ''' both byte arguments set to 0, and a nonzero return counts as failure.
    ''' </summary>
    Public Declare Function SetState Lib "ecalusb.dll" _
     Alias "#2" (ByVal stateValue As Integer, ByVal moduleIndex As Byte, ByVal ignore As Byte) As Integer
    'Set state for one ecal module
    '   Ecal module should be turned on before making this call
    'stateValue specifies the desired state of the ecal module
    'moduleIndex is not used. To be compatible with The Keysight Technologies, Inc. N4690 ECal Module  ECAL uassembly we have kept the same Parameters for SetState Fn.
    Public Declare Function GetNumberOfECalModules Lib "ECalFunctions.dll" () As Integer 'Returns a count of ecal modules attached to your system
    ''' <summary>
    ''' Used to size the byte buffer before the model and serial numbers are read.
    ''' </summary>
    Public Declare Function GetECalModelNumberMaxSize Lib "ECalFunctions.dll" () As Integer ' The max characters reserved to return the model number string
    Public Declare Function GetECalSerialNumberMaxSize Lib "ECalFunctions.dll" () As Integer ' The max characters reserved to return the serial number string 
    'Return model numbers and serial numbers
    'The recommended size of the strings is the returned value from GetECalModelNumberMaxSize
    Public Declare Function GetECalModuleModelSerialNumbers Lib "ECalFunctions.dll" (ByRef model As Byte, ByRef serial As Byte, ByVal moduleIndex As Integer) As Integer
    Public Declare Function GetNumberOfECalModulePorts Lib "ECalFunctions.dll" (Optional ByVal moduleIndex As Integer = 0) As Integer 'Returns the # of ports on the ecal
    Public Declare Function GetNumberOfECalOnePortStates Lib "ECalFunctions.dll" (Optional ByVal portIndex As Integer = 0, Optional ByVal moduleIndex As Integer = 0) As Integer 'Returns the number of different one port states available.
    Public Declare Function SetECalOnePortState Lib "ECalFunctions.dll" (ByVal portIndex As Integer, ByVal stateIndex As Integer, Optional ByVal moduleIndex As Integer = 0) As Integer 'Set one port state.
    Public Declare Function SetECalThruState Lib "ECalFunctions.dll" (Optional ByVal portIndex1 As Integer = 0, Optional ByVal portIndex2 As Integer = 1, Optional ByVal moduleIndex As Integer = 0) As Integer 'Set thru state.  Return 0 if successful.
    Public Declare Function SetECalConfidenceThruState Lib "ECalFunctions.dll" (Optional ByVal portIndex1 As Integer = 0, Optional ByVal portIndex2 As Integer = 1, Optional ByVal moduleIndex As Integer = 0) As Integer 'Sets the thru confidence state.  Return 0 if successful.
    ''' <summary>
    ''' Only the address, averages and timeout are checked; the other arguments are stored as given.
    ''' Index -1 or 0 builds a GPIB resource string from a numeric address, and index 1 takes the
    ''' address text as a complete resource string.
    ''' </summary>
    Public Sub New(ByVal CommunicationsMedia_SelectedIndex As Integer, ByVal GPIBAddress As String, ByVal GPIBAverages As String, ByVal CorrectionOn As Boolean, ByVal CalSet As Integer, Optional ByVal DebugOn As Boolean = False, Optional ByVal ECode As String = "", Optional ByVal ECalModuleType As Integer = 1, Optional ByVal GPIB_TO As String = "-1", Optional ByVal DebugECalOn As Boolean = False)
        Select Case CommunicationsMedia_SelectedIndex
            Case -1, 0
                ' A non-numeric address skips the assignment, so the "16" default is kept.
                If IsNumeric(GPIBAddress) = True Then
                    If CInt(Val(GPIBAddress)) >= 0 Then
                        ' For example, address "16" becomes "GPIB0::16::INSTR".
                        myGPIBAddress = "GPIB0::" & GPIBAddress.ToString & "::INSTR"
                    Else
                        'Bad address from the form.
                    End If
                End If
            Case 1
                ' No check here: the text is used exactly as typed, so a bad value only shows up
                ' when E8364X tries to connect.
                myGPIBAddress = GPIBAddress
        End Select
        If IsNumeric(GPIBAverages) = True Then
            ' Val reads leading digits, so "0" or "-3" fail this test and the default "1" stays.
            If CInt(Val(GPIBAverages)) > 0 Then
                myGPIBAverages = GPIBAverages
            Else
                'Bad form value.  Keep the default.
            End If
        End If
        If IsNumeric(GPIB_TO) = True Then
            ' A value such as "2500" is stored as 2500; zero, negative or non-numeric text leaves
            ' -1.
            If CInt(Val(GPIB_TO)) > 0 Then
                myGPIB_TO = CInt(Val(GPIB_TO))
            Else
                'Bad form value.  Keep the default -1
            End If
        End If
        myDebugOn = DebugOn
        myDebugECalOn = DebugECalOn
        myCorrectionON = CorrectionOn
        myCalSet = CalSet
        myECode = ECode
        myECalModuleType = ECalModuleType
    End Sub
    ''' <summary>
    ''' Reads the identity string from a new driver connection and can freeze the sweep on channel
    ''' 1. In debug mode it returns the fixed text "PNA ID" and only shows a message box if a hold
    ''' was asked for.
    ''' </summary>
    Public Function GetPNA_IDN(Optional ByVal PutPNAonHold As Boolean = False) As String
        If myDebugOn = True Then
            If PutPNAonHold = True Then
                MsgBox("PNA put on hold.", vbOKOnly + vbInformation, "PNA Grabber")
            End If
            ' The debug hold message is shown, but no command goes to the instrument.
            GetPNA_IDN = "PNA ID"
        Else
            Dim myIDN As String = ""
            ' The empty myIDN is passed in; the real identity is read back from the Idn property
            ' on the next line.
            Dim PNAObject As New E8364X(myGPIBAddress, myIDN)
            myIDN = PNAObject.Idn
            If PutPNAonHold = True Then
                ' Switching channel 1 to single sweep before hold leaves one finished sweep on
                ' screen while the trace stops updating.
                Call PNAObject.ExecutePNACommand("SENS1:SWE:MODE SING")
                Call PNAObject.ExecutePNACommand("SENS1:SWE:MODE HOLD")
            End If
            GetPNA_IDN = myIDN
        End If
    End Function
    ''' <summary>
    ''' Sends one command with no reply. In debug mode nothing happens, not even the message box.
    ''' </summary>
    Public Sub ExecutePNACommand1(ByVal PNACommand As String, Optional ByVal ShowMsgBox As Boolean = True)
        If myDebugOn = False Then
            Dim myIDN As String = ""
            Dim PNAObject As New E8364X(myGPIBAddress, myIDN)
            ' An empty command is not sent, but the confirmation box below is still shown when
            ' ShowMsgBox is True.
            If PNACommand <> "" Then Call PNAObject.ExecutePNACommand(PNACommand)
            If ShowMsgBox = True Then MsgBox("Command " & PNACommand & " sent.", vbOKOnly + vbInformation, "PNA Grabber")
        End If
    End Sub
    ''' <summary>
    ''' Returns the instrument's reply to a query. Debug mode returns a fixed placeholder text, and
    ''' an empty query returns "" without contacting the instrument.
    ''' </summary>
    Public Function ExecutePNAQuery1(ByVal PNACommand As String) As String
        If myDebugOn = True Then
            ExecutePNAQuery1 = "PNA Query result"
        Else
            Dim myIDN As String = ""
            Dim QueryResult As String = ""
            Dim PNAObject As New E8364X(myGPIBAddress, myIDN)
            If PNACommand <> "" Then QueryResult = PNAObject.ExecutePNAQuery(PNACommand)
            ExecutePNAQuery1 = QueryResult
        End If
    End Function
    ''' <summary>
    ''' Measures and saves one data segment. The real path sets correction, optionally switches the
    ''' ECal, then calls SavePELSALIOData with the stored averaging and timeout values. The debug
    ''' path writes a synthetic matrix to the same file name so later steps have a file to read.
    ''' </summary>
    Public Sub MeasurePNADataSegment(ByVal FileName As String, ByVal NParamList As Integer, ByVal ParamList() As String, ByVal ECal As String, ByVal WaitAfterMeasurement As Boolean, ByVal IncludeFrequencies As Boolean, Optional ByVal PowerMeterMeasurement As Boolean = False)
        If myDebugOn = True Then
            Dim msg As String = "Call to MeasurePNADataSegment: ECal: " & ECal & " Parameter list:"
            ' ParamList is read only up to NParamList - 1, so the array must hold at least that
            ' many entries.
            For i As Integer = 0 To NParamList - 1
                msg = msg & " " & ParamList(i)
            Next
            Dim ECalID As String = ""
            ' ECalSet obeys myDebugECalOn, not myDebugOn, so the ECal can still be switched for
            ' real while the measurement itself is simulated.
            If ECal <> "" Then Call ECalSet(ECal, ECalID)
            MsgBox(msg, vbOKOnly + vbInformation, "PNA Utility DebugOn")
            ' Two columns per parameter plus one for frequencies, e.g. NParamList 2 with
            ' frequencies gives 5 columns.
            Dim ElementsToWrite As Integer = 2 * NParamList
            If IncludeFrequencies = True Then
                ElementsToWrite = ElementsToWrite + 1
            End If
            Dim MatrixToWrite As New Complex_Number_Class.RealMatrix(2, ElementsToWrite)
            ' Columns run from 1, so the matrix is indexed from 1; column 3 holds 1.3 in row 1 and
            ' 2.3 in row 2.
            For j As Integer = 1 To ElementsToWrite
                MatrixToWrite.Element(1, j) = 1.0 + 0.1 * j
                MatrixToWrite.Element(2, j) = 2.0 + 0.1 * j
            Next
            MatrixToWrite.Write(FileName) 'No error checking done here!
        Else
            Dim ECalID As String = ""
            Dim myIDN As String = ""
            ' Correction is set before the ECal switch and the save, so the saved data reflect the
            ' chosen state, e.g. myCalSet 1 with correction off sends "SENS1:CORR OFF".
            Dim CmdStr As String = "SENS" & myCalSet.ToString & ":CORR OFF"
            If myCorrectionON = True Then CmdStr = "SENS" & myCalSet.ToString & ":CORR ON"
            Dim PNAObject As New E8364X(myGPIBAddress, myIDN)
            myIDN = PNAObject.Idn
            Call PNAObject.ExecutePNACommand(CmdStr)
            ' ECalSet reports most failures only by message box. Only a failed state switch stops
            ' the save below.
            If ECal <> "" Then Call ECalSet(ECal, ECalID)
            ' Only this exact text stops the save. If ECalSet leaves another value, such as after
            ' a parse error or a wrong E-Cal code, the save still runs.
            If ECalID = ECalStateNotSetID Then Exit Sub
            Call PNAObject.SavePELSALIOData(FileName, myGPIBAverages, NParamList, ParamList, IncludeFrequencies, PowerMeterMeasurement, myGPIB_TO)
            ' The reconnect prompt is only for manual standards; when an ECal state was given the
            ' module does the switching, so there is no pause.
            If WaitAfterMeasurement = True And ECal = "" Then
                MsgBox("Please connect standard to next port and press OK.", vbOKOnly + vbInformation, "Paused while reconnecting standard.")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Switches the ECal module to a state and returns a descriptive ID through ECal_IDN. With a
    ''' non-blank myECode, a "device,port" text is mapped to a number through the table chosen by
    ''' myECalModuleType. The serial-derived code is then checked and the DLL SetState is called.
    ''' With a blank myECode, the state text goes straight to the analyzer as a SCPI path-state
    ''' command. Most failures only show a message box; only a SetState failure sets
    ''' ECalStateNotSetID.
    ''' </summary>
    Public Sub ECalSet(ByVal ECalState As String, ByRef ECal_IDN As String)
        Dim retval1 As Integer
        If myDebugECalOn = True Then
            MsgBox("Call to ECalSet with state " & ECalState, vbOKOnly + vbInformation, "PNA Utility DebugOn")
            ECal_IDN = "Ecal ID and SN"
        Else
            If myECode.Trim <> "" Then
                'New 4-Port mode uses ECode prompted from user, not numbers provided in ECal state list.
                Dim NumericECalState As Integer
                Dim ToneDevice As String
                Dim PortSelection As Integer
                ' A numeric state such as "43" is used as given and skips the tables, so
                ' myECalModuleType has no effect for it.
                If IsNumeric(ECalState) Then
                    NumericECalState = ECalState
                Else
                    ' The error handler is armed only for the parsing below. A text with no comma
                    ' makes Left get length -1, which raises an error and jumps to the parse-error
                    ' label.
                    On Error GoTo Error_unable_to_parse_ecal_state
                    ToneDevice = Left(ECalState, InStr(ECalState, ",") - 1).ToUpper
                    ' The text after the first comma is converted to Integer, e.g. "AB,2" gives
                    ' ToneDevice "AB" and PortSelection 2; a non-numeric port raises an error that
                    ' also lands on the handler.
                    PortSelection = Right(ECalState, Len(ECalState) - InStr(ECalState, ","))
                    ' Each module type has its own table, so the same text can give different
                    ' states, e.g. "A,1" gives 0 for type 0 and 36 for type 1. Any unlisted
                    ' device, port or type goes to the parse-error label.
                    Select Case myECalModuleType
                        Case 0
                            Select Case ToneDevice.ToUpper
                                Case "A"
                                    Select Case PortSelection
                                        Case 1 'Port 1 short
                                            NumericECalState = 0
                                        Case 2 'Port 2 tone injection tee
                                            NumericECalState = 43 'A tone tee
                                        Case 3 'Port 3 tone injection tee
                                            NumericECalState = 33 ' A tone tee w/ specific semi-rigid cable
                                        Case 4 'Port 4 tone injection tee
                                            NumericECalState = 4
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "B"
                                    Select Case PortSelection
                                        Case 1 'Port 1 short
                                            NumericECalState = 0
                                        Case 2 'Port 2 tone injection tee
                                            NumericECalState = 43 'A tone tee
                                        Case 3 'Port 3 tone injection tee
                                            NumericECalState = 33 ' A tone tee w/ specific semi-rigid cable
                                        Case 4 'Port 4 tone injection tee
                                            NumericECalState = 16
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                ' The paired device entries accept only ports 1 and 2.
                                Case "AB"
                                    Select Case PortSelection
                                        Case 1 'Width of both tone injection tees (71mm+13mm)
                                            NumericECalState = 84
                                        Case 2 'Width of tone injection tees + bare cable(+ 11mm)
                                            NumericECalState = 20
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case Else
                                    GoTo Error_unable_to_parse_ecal_state
                            End Select
                        ' Type 1 accepts ports 1 to 7 for A and B, more than any other table.
                        Case 1
                            Select Case ToneDevice.ToUpper
                                Case "A"
                                    Select Case PortSelection
                                        Case 1 'Port 1 short
                                            NumericECalState = 36
                                        Case 2 'Port 2 One port state bare cable
                                            NumericECalState = 39
                                        Case 3 'Port 3 tone injection tee
                                            NumericECalState = 37 ' A tone tee w/ specific semi-rigid cable
                                        Case 4 'Port 4 tone injection BSFIK
                                            NumericECalState = 53
                                        Case 5 'Port 5 tone injection AZEF
                                            NumericECalState = 5
                                        Case 6 'Port 6 tone injection tapuA
                                            NumericECalState = 21
                                        Case 7 ' 7 Flex 1 for 7 ports on D module
                                            NumericECalState = 38
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "B"
                                    Select Case PortSelection
                                        Case 1 'Port 1 short
                                            NumericECalState = 33
                                        Case 2 'Port 2 One port state bare cable
                                            NumericECalState = 45
                                        Case 3 'Port 3 tone injection tee A
                                            NumericECalState = 37
                                        Case 4 'Port 4 tone injection BSFIK
                                            NumericECalState = 53
                                        Case 5 'Port 5 tone injection AZEF
                                            NumericECalState = 5
                                        Case 6 'Port 6 tone injection tapuA
                                            NumericECalState = 21
                                        Case 7 ' 7 Flex 1 for 7 ports on D module
                                            NumericECalState = 41
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "AB"
                                    Select Case PortSelection
                                        Case 1
                                            NumericECalState = 42
                                        Case 2
                                            NumericECalState = 40
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case Else
                                    GoTo Error_unable_to_parse_ecal_state
                            End Select
                        ' Types 2 and 3 add devices C and D and the pair codes AB, AC, AD, BC, BD
                        ' and CD; each accepts ports 1 to 4 for single letters and 1 to 2 for
                        ' pairs.
                        Case 2
                            Select Case ToneDevice.ToUpper
                                Case "A"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru shim
                                            NumericECalState = -1398
                                        Case 2 'Port 2 thru BFSIK
                                            NumericECalState = -1350
                                        Case 3 'Port 3 thru BFSMA
                                            NumericECalState = 26985
                                        Case 4 'Port 4 thru Arround
                                            NumericECalState = -26986
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "B"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru tapuA
                                            NumericECalState = -1384
                                        Case 2 'Port 2 thru K(f)SMA
                                            NumericECalState = -1381
                                        Case 3 'Port 3 thru Aroundn
                                            NumericECalState = -26986
                                        Case 4 'Port 4 thru BFSIK
                                            NumericECalState = 26985
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "C"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru SFSIK
                                            NumericECalState = -2774
                                        Case 2 'Port 2 thru SSMAf
                                            NumericECalState = -2582
                                        Case 3 'Port 3 thru Aroundn
                                            NumericECalState = -26986
                                        Case 4 'Port 4 thru BFSIK
                                            NumericECalState = 26985
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "D"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru thru K( m)SSMA 
                                            NumericECalState = -2654
                                        Case 2 'Port 2 thru SmTTYPEf
                                            NumericECalState = -2642
                                        Case 3 'Port 3 thru BFSIK
                                            NumericECalState = 26985
                                        Case 4 'Port 4 thru Aroundn
                                            NumericECalState = -26986
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "AB"
                                    Select Case PortSelection
                                        Case 1 'Port AB thru K(f)SMA
                                            NumericECalState = -2590
                                        Case 2 'Port 2 thru S(f)tapuA
                                            NumericECalState = -598
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "AC"
                                    Select Case PortSelection
                                        Case 1
                                            NumericECalState = -4011
                                        Case 2
                                            NumericECalState = 85
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "AD"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru BFSIK
                                            NumericECalState = -2517
                                        Case 2 'Port 2 thru Arounf tapuAn
                                            NumericECalState = 16042
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "BC"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru thru K(f)sma/SSMA
                                            NumericECalState = -1650
                                        Case 2 'Port 2 thru tapuA
                                            NumericECalState = -598
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "BD"
                                    Select Case PortSelection
                                        Case 1
                                            NumericECalState = -4011
                                        Case 2
                                            NumericECalState = 85
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "CD"
                                    Select Case PortSelection
                                        Case 1
                                            NumericECalState = -1352
                                        Case 2
                                            NumericECalState = 16042
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case Else
                                    GoTo Error_unable_to_parse_ecal_state
                            End Select
                        Case 3
                            Select Case ToneDevice.ToUpper
                                Case "A"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru n(m)RSMA
                                            NumericECalState = -6971
                                        Case 2 'Port 2 thru K(f)SMA
                                            NumericECalState = -14395
                                        Case 3 'Port 3 thru PJ(f)SMA
                                            NumericECalState = -14907
                                        Case 4 'Port 4 thru SSMAm
                                            NumericECalState = -9787
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "B"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru G(m)SMA
                                            NumericECalState = -11835
                                        Case 2 'Port 2 thru H(f)SMA
                                            NumericECalState = -12859
                                        Case 3 'Port 3 thru PJ(f)SMA
                                            NumericECalState = -14907
                                        Case 4 'Port 4 thru m(m)RSMA
                                            NumericECalState = -6459
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "C"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru PJ(m)SMA
                                            NumericECalState = -14895
                                        Case 2 'Port 2 thru PJ(m)SMA
                                            NumericECalState = -14899
                                        Case 3 'Port 3 thru PJ(f)SMA
                                            NumericECalState = -14907
                                        Case 4 'PJ(f)SMA 4 thru PJ(m)SMA
                                            NumericECalState = -14874
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "D"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru thru SSMAm
                                            NumericECalState = -14876
                                        Case 2 'Port 2 thru K(m)SMA
                                            NumericECalState = -14905
                                        Case 3 'Port 3 thru PJ(f)SMA
                                            NumericECalState = -14907
                                        Case 4 'Port 4 thru PJ(m)SMA
                                            NumericECalState = -14887
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "AB"
                                    Select Case PortSelection
                                        Case 1 'Port AB thru K(f)SMA
                                            NumericECalState = 13765
                                        Case 2 'Port AB thru S(f)SMA
                                            NumericECalState = 30069
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "AC"
                                    Select Case PortSelection
                                        Case 1
                                            NumericECalState = -10519
                                        Case 2
                                            NumericECalState = -2327
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "AD"
                                    Select Case PortSelection
                                        Case 1
                                            NumericECalState = -10538
                                        Case 2
                                            NumericECalState = -2346
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "BC"
                                    Select Case PortSelection
                                        Case 1
                                            NumericECalState = -5655
                                        Case 2
                                            NumericECalState = -1559
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "BD"
                                    Select Case PortSelection
                                        Case 1
                                            NumericECalState = -5674
                                        Case 2
                                            NumericECalState = -1578
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case "CD"
                                    Select Case PortSelection
                                        Case 1 'Port 1 thru G(m)SMA
                                            NumericECalState = -15051
                                        Case 2 'Port 2 thru H(f)SMA
                                            NumericECalState = 30069
                                        Case Else
                                            GoTo Error_unable_to_parse_ecal_state
                                    End Select
                                Case Else
                                    GoTo Error_unable_to_parse_ecal_state
                            End Select
                        Case Else
                            GoTo Error_unable_to_parse_ecal_state
                    End Select
                    ' Disarms the parse handler so later DLL or encoding errors go to the caller
                    ' as exceptions and are not reported as parse errors.
                    On Error GoTo 0
                End If
                ' Placeholder ID. It stays as the result if the code check below rejects the
                ' module, because that exit happens before the final ID is built.
                ECal_IDN = "AgilentE-calUnit1"
                ' Module 0 is the only module read and switched; when no modules are reported, the
                ' else branch gives a failure ID and no state is set.
                Dim NumberOfECalModules As Integer = GetNumberOfECalModules()
                If NumberOfECalModules > 0 Then
                    Dim modelnumberMaxSize As Integer = GetECalModelNumberMaxSize()
                    Dim model(0 To modelnumberMaxSize - 1) As Byte
                    ' Replaces the buffer with the byte form of maxSize spaces, which is maxSize
                    ' bytes long because a space takes one byte in UTF-8. The buffer is thus
                    ' prefilled to the reserved size.
                    model = System.Text.Encoding.UTF8.GetBytes(Space(modelnumberMaxSize))
                    Dim serialnumberMaxsize As Integer = GetECalSerialNumberMaxSize()
                    Dim serial(0 To serialnumberMaxsize - 1) As Byte
                    serial = System.Text.Encoding.UTF8.GetBytes(Space(serialnumberMaxsize))
                    'The GetECalModelNumberMaxSize called above at this point should reserve the max memory needed for the model number strings
                    'The GetECalSerialNumberMaxSize called above at this point should reserve the max memory needed for serial number strings
                    Dim moduleIndex As Integer = 0
                    Dim retVal As Integer
                    'Following function will get the model number and serial number strings for the given module Index
                    retVal = GetECalModuleModelSerialNumbers(model(0), serial(0), moduleIndex)
                    ' A read error is only reported; the code goes on with whatever the buffers
                    ' hold.
                    If retVal <> 0 Then
                        MsgBox("PNAUtiltity:ECalSet Error calling GetECalModuleModelSerialNumbers " & retVal.ToString, MsgBoxStyle.Critical)
                    End If
                    Dim utf8 As New Text.UTF8Encoding
                    ' These strings still hold the whole buffer, including any null terminator and
                    ' padding, and CheckSum below is computed over that full text.
                    Dim modelNumber As String = utf8.GetString(model)
                    Dim serialNumber As String = utf8.GetString(serial)
                    ' "PELSALIOReadECalCode" shows the computed code and then still switches;
                    ' "PELSALIOCalibrationComparison" switches with no check; any other value must
                    ' equal the computed code.
                    Select Case myECode.Trim
                        Case "PELSALIOReadECalCode"
                            Dim ecode As String = CheckSum(serialNumber)
                            MsgBox("The E-Cal Code is: " & ecode, MsgBoxStyle.Exclamation, "PNAUtility:ECalSet")
                        Case "PELSALIOCalibrationComparison"
                            'No test needed in this case. Used to compare ECal to PNA Cal kit results when running EVERY time in a for loop
                        Case Else
                            Dim ecode As String = CheckSum(serialNumber)
                            If ecode <> myECode.Trim Then
                                MsgBox("E-Cal Code is not correct. E-Cal not set.", MsgBoxStyle.Exclamation, "PNAUtility:ECalSet")
                                ' Returning here skips SetState and the delay, and leaves ECal_IDN
                                ' at the placeholder, so MeasurePNADataSegment still saves.
                                Exit Sub
                            End If
                    End Select
                    'If we get here, then we need to set the confidence thru because of a good ecode
                    retval1 = SetState(NumericECalState, 0, 0)
                    If retval1 <> 0 Then
                        MsgBox("PNAUtiltity:ECalSet Error calling SetState " & retval1.ToString, MsgBoxStyle.Exclamation, "PNAUtility:ECalSet")
                        ' The sentinel value is how MeasurePNADataSegment learns the switch failed
                        ' and skips its save.
                        ECal_IDN = ECalStateNotSetID
                        Exit Sub
                    End If
                    'Remove non-ascii characters
                    Dim mnum2 As String = ""
                    Dim sn2 As String = ""
                    ' Text is kept only up to the first null. If the buffer has no null, mnum2
                    ' stays "" and the returned ID has an empty model field.
                    If InStr(modelNumber, vbNullChar) > 0 Then
                        mnum2 = Left(modelNumber, InStr(modelNumber, vbNullChar) - 1)
                    End If
                    If InStr(serialNumber, vbNullChar) > 0 Then
                        sn2 = Left(serialNumber, InStr(serialNumber, vbNullChar) - 1)
                    End If
                    'Always return the module/serial number name to options.txt
                    mnum2 = mnum2.Trim
                    sn2 = sn2.Trim
                    ' For example, model "M1" and serial "S2" give "... Model1 M1 SN: S2", with
                    ' the first part taken from the literal.
                    ECal_IDN = "Agilent E-cal Model1 " & mnum2 & " SN: " & sn2
                Else
                    MsgBox("Was not able to read serial number from e-cal unit!", vbOKOnly)
                    ECal_IDN = "Failed to read e-cal unit number."
                End If
                ' Holds the caller for three seconds after switching. This runs on every path that
                ' reaches here; a SetState error returns earlier.
                Call delay(3)

            Else 'myECode.Trim = "", old 2-port mode. User provides E-Cal serial number from PNA firmware
                'Old behavior for 2-port and 4-port modes prior to 7/21/2016
                'Use this for 2-port mode
                'For 4-port, these ECal_States are special numbers previously defined to represent states specific to the 4-port module. 
                Dim myIDN As String = ""
                ' This path never uses myECalModuleType or the DLLs; the state text is sent to the
                ' analyzer unparsed.
                Dim PNAObject As New E8364X(myGPIBAddress, myIDN)
                ECal_IDN = "AgilentE-calUnit1"
                Dim sCmd As String = "SENSe:CORRection:CKIT:ECAL:LIST?"
                Dim sList As String = PNAObject.ExecutePNAQuery(sCmd)
                ' Any "1" character anywhere in the list reply counts as a unit being present.
                If InStr(sList, "1") > 0 Then
                    ' ECalState is added to the command as given, so it must already be in the
                    ' form the analyzer expects.
                    sCmd = "CONT:ECAL:MOD:PATH:STATe " & ECalState
                    PNAObject.ExecutePNACommand(sCmd)
                    'Get the e-cal information
                    sCmd = "SENS:CORR:CKIT:ECAL:INFormation?"
                    Dim InfoString As String = PNAObject.ExecutePNAQuery(sCmd)
                    Dim MNUM As String = "UNKNOWN"
                    Dim SN As String = "UNKNOWN"
                    Dim I As Integer = InStr(InfoString, ":")
                    Dim C As Integer = InStr(InfoString, ",")
                    If I > 0 And (C - (I + 1)) > 0 Then MNUM = Mid(InfoString, I + 1, C - (I + 1))
                    ' The second field is looked for only if there is text after the first comma;
                    ' otherwise SN stays "UNKNOWN".
                    If C < InfoString.Length Then
                        InfoString = Mid(InfoString, C + 1)
                        I = InStr(InfoString, ":")
                        C = InStr(InfoString, ",")
                        If I > 0 And (C - (I + 1)) > 0 Then SN = Mid(InfoString, I + 1, C - (I + 1))
                    End If
                    'Always return the module/serial number name to options.txt
                    MNUM = MNUM.Trim
                    SN = SN.Trim
                    ECal_IDN = "Agilent E-cal Model1 " & MNUM & " SN: " & SN
                Else 'sList did not contain any units!
                    MsgBox("PNAUtility: No E-cal units found on PNA, state not set! Query result: " & sList, MsgBoxStyle.Exclamation, "PNA Utility")
                    ' Returns before the delay with ECal_IDN still at the placeholder, so the
                    ' caller is not stopped.
                    Exit Sub
                End If
                If retval1 <> 0 Then MsgBox("SetState returned error val " & retval1, MsgBoxStyle.Exclamation)
                ' Holds the caller for three seconds after the path-state command, as in the DLL
                ' path.
                Call delay(3)
            End If 'using ECode method or not using ECode method
        End If
        ' Keeps normal completion from falling into the parse-error handler below.
        Exit Sub
' Reached by any GoTo above or by a runtime error while the handler is armed. ECal_IDN is not
' changed here, so the caller keeps its earlier value and no state is set.
Error_unable_to_parse_ecal_state:
        MsgBox("Error parsing e-cal state " & ECalState, MsgBoxStyle.Exclamation, "Error from ECalSet")
    End Sub
    ''' <summary>
    ''' Turns a string into a code of at most five characters. Each character code is weighted by
    ''' the log of its zero-based position plus 0.1, the weights are summed, and the sum's decimal
    ''' point is removed. For "AB": 65*ln(0.1) + 66*ln(1.1) = -149.668 + 6.290 = -143.3776..., which
    ''' becomes "-143377..." and is cut to "-1433".
    ''' </summary>
    Private Function CheckSum(ByVal Str As String) As String
        Dim Check As Double = 0
        For j As Integer = 0 To Len(Str) - 1
            ' Right(Str, Len - j) starts at the j-th character counted from zero, and Asc reads
            ' its first character, so this picks character j. Position 0 has weight ln(0.1), which
            ' is negative.
            Check = Check + Asc(Right(Str, Len(Str) - j)) * Math.Log(j + 0.1)
        Next
        ' Double.ToString follows the current culture, so the text that "." is removed from
        ' depends on that culture's number format; the sign is kept and uses one of the five
        ' characters.
        CheckSum = Check.ToString.Replace(".", "")
        If Len(CheckSum) > 5 Then CheckSum = Left(CheckSum, 5)
    End Function
    ''' <summary>
    ''' Waits t seconds by reading the clock in a loop, so the calling thread stays busy and any
    ''' form on it does not respond. With t = 3 it returns once Now passes the start time plus 3
    ''' seconds; t of 0 or less returns at once.
    ''' </summary>
    Private Sub delay(ByVal t As Integer)
        Dim s As DateTime = Now
        Dim e As DateTime = Now
        s = s.AddSeconds(t)
        While s > e
            e = Now
        End While
    End Sub

End Class
