' Presents one port-based source-measure API over two back ends, chosen by InstrumentID. When the
' ID is "HP4142B", each call becomes text commands sent through a shared GPIB driver. Any other ID
' makes each call open a U272x IVI session, apply or read one setting, and close it again. On the
' HP path, ranges, limits and NPLC are cached per port in fields and only sent when a level is
' forced, so SetPortConfig and the limit setters must run before Set_voltage, Set_current and the
' reads. Currents cross the public API in mA and are scaled to A at the instrument. The two ramp
' methods step Output1 in shrinking increments while watching a current, then interpolate the
' setting that hits the target.
Imports Agilent.AgilentU272x.Interop

''' <summary>
''' Ports are named by the strings "Output1" and "Output2". On the HP path, any other string shows a
''' message box and then executes Stop, which halts the program as a breakpoint would.
''' </summary>
Public Class U2722A
    ''' <summary>
    ''' Built with a fixed GPIB address whenever an instance is created, whichever back end is
    ''' selected; only the HP branches send anything through it.
    ''' </summary>
    Dim hp4142Driver As New gpib_Driver.hp4142b("GPIB0::23::INSTR", 23)

    ''' <summary>
    ''' Output1 cache used only by the HP branches. Limits are held in volts and amperes, ranges
    ''' hold offset codes, and NPLC holds the negated value. These defaults apply until
    ''' SetPortConfig or a limit setter runs; for example, Set_voltage run first would send a
    ''' current limit of 0.
    ''' </summary>
    Dim smu1CurrentLimit As Double = 0#
    Dim smu1VoltageLimit As Double = 0#
    Dim smu1Vrange As Integer = 11
    Dim smu1Crange As Integer = 11
    Dim smu1NPLC As Integer = -1

    ''' <summary>
    ''' Output2 cache, with the same units and defaults as the Output1 fields above.
    ''' </summary>
    Dim smu2CurrentLimit As Double = 0#
    Dim smu2VoltageLimit As Double = 0#
    Dim smu2Vrange As Integer = 11
    Dim smu2Crange As Integer = 11
    Dim smu2NPLC As Integer = -1

    ''' <summary>
    ''' Set by Enable_port on the HP path. While a flag is False, Set_voltage and Set_current send
    ''' nothing for that port.
    ''' </summary>
    Dim smu1_enable As Boolean = False
    Dim smu2_enable As Boolean = False

    Dim port As String = "Output1"
    Dim InstrumentID As String = "USBInstrument1"
    ''' <summary>
    ''' Raised for the duration of ReadAll and Get_Configure and cleared at their end.
    ''' </summary>
    Dim U27_busy As Boolean = False
    ''' <summary>
    ''' Passed as the option string to every U272x Initialize call. Simulation stays on unless the
    ''' constructor is told otherwise.
    ''' </summary>
    Dim U27_debug As String = "Simulate=true"

    ''' <summary>
    ''' An empty ID keeps the default "USBInstrument1". The exact ID "HP4142B" routes every later
    ''' call to the GPIB driver instead of the U272x driver.
    ''' </summary>
    Sub New(ByVal U2722AInstrumentID As String, ByVal DebugOn As Boolean)

        If DebugOn = True Then
            U27_debug = "Simulate=true"
        Else
            U27_debug = "Simulate=false"
        End If

        If U2722AInstrumentID <> "" Then
            InstrumentID = U2722AInstrumentID
        Else

        End If

    End Sub

    ''' <summary>
    ''' On the U272x path, opens a session only long enough to read the identity strings. On the HP
    ''' path, the reply to "UNT?" is returned as the firmware text.
    ''' </summary>
    Public Sub Open_U27(ByRef FirmWareRev_ As String, ByRef Instrument As String)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            Instrument = viPtr.Identity.Description
            FirmWareRev_ = viPtr.Identity.InstrumentFirmwareRevision
            viPtr.Close()
        Else
            Instrument = hp4142Driver.Idn.ToString
            FirmWareRev_ = hp4142Driver.Query("UNT?")
        End If
    End Sub

    ''' <summary>
    ''' The HP branch sends "AB" before "*RST". The U272x branch resets through the driver's utility
    ''' interface in a short-lived session.
    ''' </summary>
    Public Sub ResetU2722A()
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            viPtr.Utility.Reset()
            viPtr.Close()
        Else
            hp4142Driver.Send("AB")
            hp4142Driver.Send("*RST")
        End If
    End Sub

    ''' <summary>
    ''' NPLC, range and limit settings for one port. NPLC and limits must be set before any level is
    ''' forced on the HP path, because those branches only fill the cache. C_NPLC is applied on the
    ''' U272x path only.
    ''' </summary>
    Public Sub SetPortConfig(ByVal port As String, ByVal V_NPLC As Integer, ByVal C_NPLC As Integer, ByVal Vrange As Integer, ByVal Crange As Integer, ByVal VLimit As Double, ByVal CLimit As Double)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            ' The output is turned off here and this method never turns it back on. Enable_port
            ' must run afterwards before the port sources anything.
            viPtr.Outputs(port).Enabled = False
            viPtr.Outputs(port).VoltageRange = Vrange
            viPtr.Outputs(port).CurrentRange = Crange
            viPtr.Outputs(port).VoltageLimit = VLimit
            ' CLimit arrives in mA; the driver takes amperes, so 100 mA becomes 0.1.
            viPtr.Outputs(port).CurrentLimit = CLimit / 1000
            viPtr.Outputs2(port).VoltageNPLC = V_NPLC
            viPtr.Outputs2(port).CurrentNPLC = C_NPLC

            viPtr.Close()
        Else
            If port = "Output1" Then
                ' Caller indices are shifted into the codes sent in DV/DI commands. Example:
                ' Vrange 2 gives 13, and Crange 3 gives 17.
                smu1Vrange = Vrange + 11
                smu1Crange = Crange + 14
                smu1VoltageLimit = VLimit
                smu1CurrentLimit = CLimit / 1000
                ' Stored negated, so V_NPLC 5 is later sent by the read methods as "AV-5".
                smu1NPLC = -V_NPLC
            ElseIf port = "Output2" Then
                smu2Vrange = Vrange + 11
                smu2Crange = Crange + 14
                smu2VoltageLimit = VLimit
                smu2CurrentLimit = CLimit / 1000
                smu2NPLC = -V_NPLC
            Else
                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If
        End If
    End Sub

    ''' <summary>
    ''' On the HP path, the limit is only cached and takes effect at the next Set_voltage, which
    ''' sends it as the compliance value of the DV command.
    ''' </summary>
    Public Sub SetCurrentLimit(ByVal port As String, ByVal Climit As Double)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            viPtr.Outputs(port).CurrentLimit = Climit / 1000
            viPtr.Close()
        Else
            If port = "Output1" Then
                smu1CurrentLimit = Climit / 1000
            ElseIf port = "Output2" Then
                smu2CurrentLimit = Climit / 1000
            Else
                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If
        End If
    End Sub

    ''' <summary>
    ''' On the HP path, the limit is only cached and is applied at the next Set_current as the
    ''' compliance value of the DI command.
    ''' </summary>
    Public Sub SetVoltageLimit(ByVal port As String, ByVal Vlimit As Double)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            viPtr.Outputs(port).VoltageLimit = Vlimit
            viPtr.Close()
        Else
            If port = "Output1" Then
                smu1VoltageLimit = Vlimit
            ElseIf port = "Output2" Then
                smu2VoltageLimit = Vlimit
            Else
                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If
        End If
    End Sub

    ''' <summary>
    ''' On the HP path, the command is "CN" plus the channel number when value is True, or "CL" plus
    ''' the number when False. The recorded flag is what later allows Set_voltage and Set_current to
    ''' act.
    ''' </summary>
    Public Sub Enable_port(ByVal port As String, ByVal value As Boolean)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            viPtr.Outputs(port).Enabled = value
            viPtr.Close()
        Else
            Dim cmd As String

            If port = "Output1" Then
                smu1_enable = value
                If smu1_enable = True Then
                    cmd = "CN1"
                Else
                    cmd = "CL1"
                End If
                hp4142Driver.Send(cmd)

            ElseIf port = "Output2" Then
                smu2_enable = value
                If smu2_enable = True Then
                    cmd = "CN2"
                Else
                    cmd = "CL2"
                End If
                hp4142Driver.Send(cmd)
            Else
                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If
        End If
    End Sub

    ''' <summary>
    ''' V_Level is in volts on both paths, with no scaling.
    ''' </summary>
    Public Sub Set_voltage(ByVal port As String, ByVal V_Level As Double)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            viPtr.Outputs(port).VoltageLevel = V_Level
            viPtr.Close()
        Else
            Dim cmd As String

            ' "CN1" is re-sent before every force. The DV command carries the cached range code
            ' and current limit. With range code 13 and limit 0.1 A, setting 1.5 V sends
            ' "DV1,13,1.5,0.1". InvariantCulture keeps '.' as the decimal separator on any system
            ' locale.
            If (port = "Output1") And smu1_enable = True Then
                cmd = "CN1"
                hp4142Driver.Send(cmd)
                cmd = "DV1," & smu1Vrange & "," & V_Level.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & smu1CurrentLimit.ToString(System.Globalization.CultureInfo.InvariantCulture)
                hp4142Driver.Send(cmd)
            End If

            If (port = "Output2") And smu2_enable = True Then
                cmd = "CN2"
                hp4142Driver.Send(cmd)
                cmd = "DV2," & smu2Vrange & "," & V_Level.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & smu2CurrentLimit.ToString(System.Globalization.CultureInfo.InvariantCulture)
                hp4142Driver.Send(cmd)

            End If

            ' Checked separately after both branches. A known port that is disabled therefore
            ' returns silently, while an unknown port stops here.
            If (port <> "Output1") And (port <> "Output2") Then
                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If

        End If
    End Sub

    ''' <summary>
    ''' C_Level is in mA and sent as amperes. With current code 14 and voltage limit 5, setting 2.5
    ''' mA on Output1 sends "DI1,14,0.0025,5".
    ''' </summary>
    Public Sub Set_current(ByVal port As String, ByVal C_Level As Double)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            viPtr.Outputs(port).CurrentLevel = C_Level / 1000
            viPtr.Close()
        Else
            Dim cmd As String

            If (port = "Output1") And (smu1_enable = True) Then
                cmd = "CN1"
                hp4142Driver.Send(cmd)
                cmd = "DI1," & smu1Crange & "," & (C_Level / 1000).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & smu1VoltageLimit.ToString(System.Globalization.CultureInfo.InvariantCulture)
                hp4142Driver.Send(cmd)
            End If

            If (port = "Output2") And (smu2_enable = True) Then
                cmd = "CN2"
                hp4142Driver.Send(cmd)
                cmd = "DI2," & smu2Crange & "," & (C_Level / 1000).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & smu2VoltageLimit.ToString(System.Globalization.CultureInfo.InvariantCulture)
                hp4142Driver.Send(cmd)
            End If

            If (port <> "Output1") And (port <> "Output2") Then
                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If
        End If
    End Sub

    ''' <summary>
    ''' On the HP path, the cached NPLC is sent with "AV" before a single-shot voltage measurement.
    ''' If SetPortConfig never ran, the default -1 is sent as "AV-1".
    ''' </summary>
    Public Sub ReadVoltage(ByVal port As String, ByRef Voltage As Double)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            Voltage = viPtr.Outputs(port).Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeVoltage)
            viPtr.Close()
        Else
            Dim cmd As String

            If port = "Output1" Then

                cmd = "AV" & smu1NPLC
                hp4142Driver.Send(cmd)
                cmd = "FMT2;TV1,0"
                hp4142Driver.Send(cmd)
                ' Scan returns the reply text, which must parse as an invariant-culture number;
                ' any other text makes Double.Parse throw a FormatException.
                Voltage = Double.Parse(hp4142Driver.Scan(), System.Globalization.CultureInfo.InvariantCulture)

            ElseIf port = "Output2" Then

                cmd = "AV" & smu2NPLC
                hp4142Driver.Send(cmd)
                cmd = "FMT2;TV2,0"
                hp4142Driver.Send(cmd)
                Voltage = Double.Parse(hp4142Driver.Scan(), System.Globalization.CultureInfo.InvariantCulture)
            Else

                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns the measured current in mA on both paths. The instrument reports amperes, so 0.0042
    ''' A comes back as 4.2.
    ''' </summary>
    Public Sub ReadCurrent(ByVal port As String, ByRef Current As Double)
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            Current = viPtr.Outputs(port).Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeCurrent) * 1000
            viPtr.Close()
        Else
            Dim cmd As String

            If port = "Output1" Then

                cmd = "AV" & smu1NPLC
                hp4142Driver.Send(cmd)
                cmd = "FMT2;TI1,0"
                hp4142Driver.Send(cmd)
                ' Multiplied by 1000 to match the mA unit of the U272x branch.
                Current = Double.Parse(hp4142Driver.Scan(), System.Globalization.CultureInfo.InvariantCulture) * 1000
            ElseIf port = "Output2" Then

                cmd = "AV" & smu2NPLC
                hp4142Driver.Send(cmd)
                cmd = "FMT2;TI2,0"
                hp4142Driver.Send(cmd)
                Current = Double.Parse(hp4142Driver.Scan(), System.Globalization.CultureInfo.InvariantCulture) * 1000
            Else

                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Measures voltage, then current, on Output1, then the same on Output2, all in one session or
    ''' one command sequence. Currents are returned in mA.
    ''' </summary>
    Public Sub ReadAll(ByRef Voltage1 As Double, ByRef Current1 As Double, ByRef Voltage2 As Double, ByRef Current2 As Double)
        Dim cmd As String

        U27_busy = True
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

            Voltage1 = viPtr.Outputs("Output1").Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeVoltage)
            Current1 = viPtr.Outputs("Output1").Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeCurrent) * 1000

            Voltage2 = viPtr.Outputs("Output2").Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeVoltage)
            Current2 = viPtr.Outputs("Output2").Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeCurrent) * 1000
            viPtr.Close()

        Else
            ' "AV" is sent once per port here and covers both measurements on that port. This
            ' differs from ReadVoltage and ReadCurrent, which send it before each one.
            cmd = "AV" & Convert.ToString(smu1NPLC, 10)
            hp4142Driver.Send(cmd)
            cmd = "FMT2;TV1,0"
            hp4142Driver.Send(cmd)
            Voltage1 = Double.Parse(hp4142Driver.Scan(), System.Globalization.CultureInfo.InvariantCulture)
            cmd = "FMT2;TI1,0"
            hp4142Driver.Send(cmd)
            Current1 = Double.Parse(hp4142Driver.Scan(), System.Globalization.CultureInfo.InvariantCulture) * 1000

            ' Output2 takes its own cached NPLC before its two measurements.
            cmd = "AV" & Convert.ToString(smu2NPLC, 10)
            hp4142Driver.Send(cmd)
            cmd = "FMT2;TV2,0"
            hp4142Driver.Send(cmd)
            Voltage2 = Double.Parse(hp4142Driver.Scan(), System.Globalization.CultureInfo.InvariantCulture)
            cmd = "FMT2;TI2,0"
            hp4142Driver.Send(cmd)
            Current2 = Double.Parse(hp4142Driver.Scan(), System.Globalization.CultureInfo.InvariantCulture) * 1000
        End If

        U27_busy = False

    End Sub

    ''' <summary>
    ''' Range values are returned as strings. The integer ranges are converted implicitly when
    ''' assigned to the ByRef String parameters.
    ''' </summary>
    Public Sub Get_Configure(ByVal port As String, ByRef V_NPLC As Integer, ByRef C_NPLC As Integer, ByRef VoltageRange As String, ByRef CurrentRange As String, ByRef VoltageLimit As Double, ByRef CurrentLimit As Double)
        'Write results locally
        U27_busy = True
        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)
            ' Read back from the instrument, so the values reflect what the driver holds rather
            ' than what this class last wrote.
            V_NPLC = viPtr.Outputs2(port).VoltageNPLC
            C_NPLC = viPtr.Outputs2(port).CurrentNPLC
            VoltageRange = viPtr.Outputs(port).VoltageRange
            CurrentRange = viPtr.Outputs(port).CurrentRange
            VoltageLimit = viPtr.Outputs(port).VoltageLimit
            ' Converted from A back to mA, mirroring the division in SetPortConfig.
            CurrentLimit = viPtr.Outputs(port).CurrentLimit * 1000
            viPtr.Close()
        Else
            If port = "Output1" Then
                ' These are the offset codes, while the U272x branch returns the driver's range
                ' values. The limit is stored in A and returned in mA, as in that branch. NPLC
                ' outputs are left unchanged here.
                VoltageRange = smu1Vrange
                CurrentRange = smu1Crange
                VoltageLimit = smu1VoltageLimit
                CurrentLimit = smu1CurrentLimit * 1000
            ElseIf port = "Output2" Then
                VoltageRange = smu2Vrange
                CurrentRange = smu2Crange
                VoltageLimit = smu2VoltageLimit
                CurrentLimit = smu2CurrentLimit * 1000
            Else
                MsgBox("In U2722A lib: could not parse port")
                Stop
            End If
        End If

        U27_busy = False
    End Sub

    ''' <summary>
    ''' Raises the Output1 voltage from 0 in three phases. Full deltaVbMax steps run until the
    ''' watched current passes 80% of Bias1, then steps of 0.2×deltaVbMax until 95%, then
    ''' 0.1×deltaVbMax until Bias1. Example with deltaVbMax 0.1 V: steps are 0.1, then 0.02, then
    ''' 0.01. Each step aborts to the error label if the next voltage would exceed VbLimit, or if
    ''' the compliance-side current exceeds 0.99×IbLimit.
    ''' </summary>
    Public Sub VoltageRampUp(ByVal Bias1 As Double, ByVal Bias2 As Double, ByVal deltaVbMax As Double, ByVal VbLimit As Double, ByVal IbLimit As Double, ByRef VbFinal As Double)

        Dim v1Prev2 As Double = 0
        Dim v1Prev1 As Double = 0
        Dim i1Prev2 As Double = 0
        Dim i1Prev1 As Double = 0
        Dim i1Now As Double = 0
        Dim i2Now As Double = 0
        Dim deltaVb As Double = deltaVbMax
        Dim v1 As Double = 0.0

        If InstrumentID <> "HP4142B" Then

            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

100:
            'Larger steps
            While i1Now <= 0.8 * Bias1
                ' The check uses the voltage the step would reach, so v1 never passes VbLimit in
                ' magnitude.
                If (Math.Abs(v1 + deltaVb) > VbLimit) Then GoTo ERROR_LABEL
                v1 += deltaVb
                ' Given the parameter order of FastVoltageControl, i1Now receives the Output2
                ' current and i2Now the Output1 current. The loops therefore chase Bias1 on
                ' Output2 and compare Output1 against IbLimit.
                FastVoltageControl(v1, IbLimit, i1Now, i2Now, viPtr)
                If Math.Abs(i2Now) > 0.99 * IbLimit Then GoTo ERROR_LABEL
                'shift readings
                v1Prev2 = v1Prev1
                i1Prev2 = i1Prev1
                v1Prev1 = v1
                i1Prev1 = i1Now
                ' Reaching the target mid-phase jumps straight to the interpolation and skips the
                ' finer phases.
                If (i1Now >= Bias1) Then GoTo 800
            End While

            'medium steps
            deltaVb = 0.2 * deltaVb

            ' If the large phase already left the current above 95% of Bias1, this loop body never
            ' runs.
            While i1Now <= 0.95 * Bias1
                If (Math.Abs(v1 + deltaVb) > VbLimit) Then GoTo ERROR_LABEL
                v1 += deltaVb
                FastVoltageControl(v1, IbLimit, i1Now, i2Now, viPtr)
                If Math.Abs(i2Now) > 0.99 * IbLimit Then GoTo ERROR_LABEL
                'shift readings
                v1Prev2 = v1Prev1
                i1Prev2 = i1Prev1
                v1Prev1 = v1
                i1Prev1 = i1Now
                If (i1Now >= Bias1) Then GoTo 800
            End While

            'small steps
            deltaVb = 0.5 * deltaVb

            ' The smallest steps continue until the target is reached or a limit aborts.
            While (i1Now <= Bias1)
                If Math.Abs(v1 + deltaVb) > VbLimit Then GoTo ERROR_LABEL
                v1 += deltaVb
                FastVoltageControl(v1, IbLimit, i1Now, i2Now, viPtr)
                If Math.Abs(i2Now) > 0.99 * IbLimit Then GoTo ERROR_LABEL
                'shift readings
                v1Prev2 = v1Prev1
                i1Prev2 = i1Prev1
                v1Prev1 = v1
                i1Prev1 = i1Now
                If i1Now >= Bias1 Then Exit While
            End While

800:
            'linear interpolation for Vb
            VbFinal = v1Prev2 + (v1Prev1 - v1Prev2) / (i1Prev1 - i1Prev2) * (Bias1 - i1Prev2)
            ' Example: pairs (0.70 V, 9.0 mA) and (0.72 V, 10.4 mA) with Bias1 10 give 0.70 +
            ' 0.02/1.4×1.0 ≈ 0.714 V. If the first step already passes the target, prev2 is still
            ' (0, 0): 0.1 V reaching 12 mA gives 0.1/12×10 ≈ 0.083 V. Equal currents in the two
            ' pairs make the denominator zero, which gives an infinite or NaN result.
            viPtr.Close()

            Return

ERROR_LABEL:
            ' The session stays open while the dialogs wait for the user.
            Dim result As MsgBoxResult = MsgBox("Voltage ramp failed: v1 = " & v1.ToString & " V, i1 = " & i2Now.ToString & " mA, i2 = " & i1Now.ToString & " mA", MsgBoxStyle.RetryCancel Or MsgBoxStyle.ApplicationModal, "PNA Grabber")
            result = MsgBox("Do you want to retry the voltage ramp?", MsgBoxStyle.RetryCancel Or MsgBoxStyle.ApplicationModal, "PNA Grabber")
            ' Retry clears every reading and the step size and restarts the whole ramp from 0 V in
            ' the same session.
            If (result = MsgBoxResult.Retry) Then

                v1Prev2 = 0
                v1Prev1 = 0
                i1Prev2 = 0
                i1Prev1 = 0
                i1Now = 0
                i2Now = 0
                deltaVb = deltaVbMax
                v1 = 0
                GoTo 100
            Else
                ' On cancel, the last commanded voltage is returned instead of an interpolated
                ' one.
                VbFinal = v1
                viPtr.Close()
                Return
            End If
        Else
200:
            'Larger steps
            While i1Now <= 0.8 * Bias1
                ' Same three-phase ramp as the U272x branch, driven through FastVoltageControlHP.
                ' There is no session here, so nothing is closed on return.
                If (Math.Abs(v1 + deltaVb) > VbLimit) Then GoTo ERROR_LABEL2
                v1 += deltaVb
                FastVoltageControlHP(v1, IbLimit, i1Now, i2Now)
                If Math.Abs(i2Now) > 0.99 * IbLimit Then GoTo ERROR_LABEL2
                'shift readings
                v1Prev2 = v1Prev1
                i1Prev2 = i1Prev1
                v1Prev1 = v1
                i1Prev1 = i1Now
                If (i1Now >= Bias1) Then GoTo 900
            End While

            'medium steps
            deltaVb = 0.2 * deltaVb

            While i1Now <= 0.95 * Bias1
                If (Math.Abs(v1 + deltaVb) > VbLimit) Then GoTo ERROR_LABEL2
                v1 += deltaVb
                FastVoltageControlHP(v1, IbLimit, i1Now, i2Now)
                If Math.Abs(i2Now) > 0.99 * IbLimit Then GoTo ERROR_LABEL2
                'shift readings
                v1Prev2 = v1Prev1
                i1Prev2 = i1Prev1
                v1Prev1 = v1
                i1Prev1 = i1Now
                If (i1Now >= Bias1) Then GoTo 900
            End While

            'small steps
            deltaVb = 0.5 * deltaVb

            While (i1Now <= Bias1)
                If Math.Abs(v1 + deltaVb) > VbLimit Then GoTo ERROR_LABEL2
                v1 += deltaVb
                FastVoltageControlHP(v1, IbLimit, i1Now, i2Now)
                If Math.Abs(i2Now) > 0.99 * IbLimit Then GoTo ERROR_LABEL2
                'shift readings
                v1Prev2 = v1Prev1
                i1Prev2 = i1Prev1
                v1Prev1 = v1
                i1Prev1 = i1Now
                If i1Now >= Bias1 Then Exit While
            End While

900:
            'linear interpolation for Vb
            VbFinal = v1Prev2 + (v1Prev1 - v1Prev2) / (i1Prev1 - i1Prev2) * (Bias1 - i1Prev2)
            Return

ERROR_LABEL2:
            Dim result2 As MsgBoxResult = MsgBox("Voltage ramp failed: v1 = " & v1.ToString & " V, i1 = " & i2Now.ToString & " mA, i2 = " & i1Now.ToString & " mA", MsgBoxStyle.RetryCancel Or MsgBoxStyle.ApplicationModal, "PNA Grabber")
            result2 = MsgBox("Do you want to retry the voltage ramp?", MsgBoxStyle.RetryCancel Or MsgBoxStyle.ApplicationModal, "PNA Grabber")
            If (result2 = MsgBoxResult.Retry) Then

                v1Prev2 = 0
                v1Prev1 = 0
                i1Prev2 = 0
                i1Prev1 = 0
                i1Now = 0
                i2Now = 0
                deltaVb = deltaVbMax
                v1 = 0
                ' Retry restarts the ramp from 0 V at full step size.
                GoTo 200
            Else
                VbFinal = v1
                Return
            End If

        End If
    End Sub

    ''' <summary>
    ''' Uses the session the ramp already opened, so a step costs no Initialize or Close. The
    ''' compliance (mA to A) is set before the level so the new voltage is applied under the
    ''' intended limit. Output2 is measured before Output1, and both are returned in mA.
    ''' </summary>
    Private Sub FastVoltageControl(ByVal V_level As Double, ByVal Ilimit As Double, ByRef Channel2_Current As Double, ByRef Channel1_Current As Double, ByRef IVI As IAgilentU272x2)
        'Keep responses very quick - no CheckError, no extra property calls
        IVI.Outputs("Output1").CurrentLimit = Ilimit / 1000
        IVI.Outputs("Output1").VoltageLevel = V_level
        Channel2_Current = IVI.Outputs("Output2").Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeCurrent) * 1000
        Channel1_Current = IVI.Outputs("Output1").Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeCurrent) * 1000
    End Sub

    Private Sub FastVoltageControlHP(ByVal V_level As Double, ByVal Ilimit As Double, ByRef Channel2_Current As Double, ByRef Channel1_Current As Double)
        'Keep responses very quick - no CheckError, no extra property calls
        Dim cmd As String

        ' Sends the force directly with the cached Output1 voltage range code. Unlike Set_voltage,
        ' it sends no "CN1" and ignores smu1_enable, so the channel must already be on. Ilimit is
        ' converted from mA to A.
        cmd = "DV1," & smu1Vrange & "," & V_level & "," & Ilimit / 1000
        hp4142Driver.Send(cmd)

        ' Each ReadCurrent call re-sends "AV" and a measurement command, so a step costs two round
        ' trips after the force.
        ReadCurrent("Output2", Channel2_Current)
        ReadCurrent("Output1", Channel1_Current)

    End Sub

    ''' <summary>
    ''' Mirrors VoltageRampUp, but sources current on Output1. i1 steps up in mA from 0 while the
    ''' Output2 current is compared with Bias1, and the Output1 voltage must stay within
    ''' 0.99×VbLimit. IbFinal is the interpolated Output1 current at which Output2 reaches Bias1.
    ''' Example: pairs (1.0 mA, 8 mA) and (1.2 mA, 11 mA) with Bias1 10 give 1.0 + 0.2/3×2 ≈ 1.133
    ''' mA.
    ''' </summary>
    Public Sub CurrentRampUp(ByVal Bias1 As Double, ByVal Bias2 As Double, ByVal deltaIbMax As Double, ByVal VbLimit As Double, ByVal IbLimit As Double, ByRef IbFinal As Double)
        Dim i1Prev2 As Double = 0
        Dim i1Prev1 As Double = 0
        Dim i2Prev2 As Double = 0
        Dim i2Prev1 As Double = 0
        Dim i2Now As Double = 0
        Dim v1Now As Double = 0
        Dim deltai1 As Double = deltaIbMax
        Dim i1 As Double = 0

        If InstrumentID <> "HP4142B" Then
            Dim viPtr As Agilent.AgilentU272x.Interop.IAgilentU272x2
            viPtr = New Agilent.AgilentU272x.Interop.AgilentU272x
            viPtr.Initialize(InstrumentID, False, False, U27_debug)

100:
            'Larger steps
            While i2Now <= 0.8 * Bias1
                If (Math.Abs(i1 + deltai1) > IbLimit) Then GoTo ERROR_LABEL
                i1 += deltai1
                ' Here the outputs line up with the parameter names: i2Now gets the Output2
                ' current and v1Now the Output1 voltage.
                FastCurrentControl(i1, VbLimit, i2Now, v1Now, viPtr)
                ' The voltage check runs after the step has been applied. The step check above
                ' uses the current the step would reach.
                If Math.Abs(v1Now) > 0.99 * VbLimit Then GoTo ERROR_LABEL
                'shift readings
                i1Prev2 = i1Prev1
                i2Prev2 = i2Prev1
                i1Prev1 = i1
                i2Prev1 = i2Now

                If i2Now >= Bias1 Then GoTo 800
            End While
            'medium steps
            deltai1 = 0.2 * deltai1

            While i2Now <= 0.95 * Bias1
                If (Math.Abs(i1 + deltai1) > IbLimit) Then GoTo ERROR_LABEL
                i1 += deltai1
                FastCurrentControl(i1, VbLimit, i2Now, v1Now, viPtr)
                If Math.Abs(v1Now) > 0.99 * VbLimit Then GoTo ERROR_LABEL
                'shift readings
                i1Prev2 = i1Prev1
                i2Prev2 = i2Prev1
                i1Prev1 = i1
                i2Prev1 = i2Now
                If i2Now >= Bias1 Then GoTo 800
            End While
            'small steps
            deltai1 = 0.5 * deltai1

            While i2Now <= Bias1
                If Math.Abs(i1 + deltai1) > IbLimit Then GoTo ERROR_LABEL
                i1 += deltai1
                FastCurrentControl(i1, VbLimit, i2Now, v1Now, viPtr)
                If Math.Abs(v1Now) > 0.99 * VbLimit Then GoTo ERROR_LABEL
                'shift readings
                i1Prev2 = i1Prev1
                i2Prev2 = i2Prev1
                i1Prev1 = i1
                i2Prev1 = i2Now

                If i2Now >= Bias1 Then Exit While
            End While

800:
            'linear interpolation for Ib
            IbFinal = i1Prev2 + (i1Prev1 - i1Prev2) / (i2Prev1 - i2Prev2) * (Bias1 - i2Prev2)
            viPtr.Close()

            Return

ERROR_LABEL:
            MsgBox("Current ramp failed: v1 = " & v1Now.ToString & " V, i1 = " & i1.ToString & " mA, i2 = " & i2Now.ToString & " mA", MsgBoxStyle.OkOnly, "PNA Grabber")
            Dim result As MsgBoxResult = MsgBox("Do you want to retry the current ramp?", MsgBoxStyle.RetryCancel Or MsgBoxStyle.ApplicationModal, "PNA Grabber")
            If (result = MsgBoxResult.Retry) Then

                i1Prev2 = 0
                i1Prev1 = 0
                i2Prev2 = 0
                i2Prev1 = 0
                v1Now = 0
                i2Now = 0
                deltai1 = deltaIbMax
                i1 = 0
                GoTo 100
            Else
                ' On cancel, the last commanded current is returned without interpolation.
                IbFinal = i1
                viPtr.Close()
                Return
            End If
        Else
            ' The HP branch traces each step to the console and appends it to a fixed log file.
            ' WriteAllText with append True creates the file if needed, but its folder must
            ' already exist, or an exception is raised.
            Console.WriteLine("***Starting Rampup")
            My.Computer.FileSystem.WriteAllText("C:\dataPNAGrabber\log\RampupLog.txt", "***Starting Rampup " & My.Computer.Clock.LocalTime & vbCrLf, True)

200:
            'Larger steps
            While i2Now <= 0.8 * Bias1
                If (Math.Abs(i1 + deltai1) > IbLimit) Then GoTo ERROR_LABEL2
                i1 += deltai1
                FastCurrentControlHP(i1, VbLimit, i2Now, v1Now)
                Console.WriteLine(" ib = " & i1 & " TransOutCurr = " & i2Now)
                ' Values are written with three decimals. Current is in mA and voltage in volts.
                Dim Log = " ib = " & Format(i1, "0.000") & " TransOutCurr = " & Format(i2Now, "0.000") & " Vb = " & Format(v1Now, "0.000") & vbCrLf
                My.Computer.FileSystem.WriteAllText("C:\dataPNAGrabber\log\RampupLog.txt", Log, True)

                If Math.Abs(v1Now) > 0.99 * VbLimit Then GoTo ERROR_LABEL2
                'shift readings
                i1Prev2 = i1Prev1
                i2Prev2 = i2Prev1
                i1Prev1 = i1
                i2Prev1 = i2Now

                ' A reached target skips the finer phases and goes to the interpolation at label
                ' 900.
                If i2Now >= Bias1 Then GoTo 900
            End While
            'medium steps
            deltai1 = 0.2 * deltai1

            While i2Now <= 0.95 * Bias1
                If (Math.Abs(i1 + deltai1) > IbLimit) Then GoTo ERROR_LABEL2
                i1 += deltai1
                FastCurrentControlHP(i1, VbLimit, i2Now, v1Now)
                Console.WriteLine(" ib = " & i1 & " TransOutCurr = " & i2Now)
                Dim Log = " ib = " & Format(i1, "0.000") & " TransOutCurr = " & Format(i2Now, "0.000") & " Vb = " & Format(v1Now, "0.000") & vbCrLf
                My.Computer.FileSystem.WriteAllText("C:\dataPNAGrabber\log\RampupLog.txt", Log, True)

                If Math.Abs(v1Now) > 0.99 * VbLimit Then GoTo ERROR_LABEL2
                'shift readings
                i1Prev2 = i1Prev1
                i2Prev2 = i2Prev1
                i1Prev1 = i1
                i2Prev1 = i2Now
                If i2Now >= Bias1 Then GoTo 900
            End While
            'small steps
            deltai1 = 0.5 * deltai1

            While i2Now <= Bias1
                If Math.Abs(i1 + deltai1) > IbLimit Then GoTo ERROR_LABEL2
                i1 += deltai1
                FastCurrentControlHP(i1, VbLimit, i2Now, v1Now)
                Console.WriteLine(" ib = " & i1 & " TransOutCurr = " & i2Now)
                Dim Log = " ib = " & Format(i1, "0.000") & " TransOutCurr = " & Format(i2Now, "0.000") & " Vb = " & Format(v1Now, "0.000") & vbCrLf
                My.Computer.FileSystem.WriteAllText("C:\dataPNAGrabber\log\RampupLog.txt", Log, True)
                If Math.Abs(v1Now) > 0.99 * VbLimit Then GoTo ERROR_LABEL2
                'shift readings
                i1Prev2 = i1Prev1
                i2Prev2 = i2Prev1
                i1Prev1 = i1
                i2Prev1 = i2Now

                If i2Now >= Bias1 Then Exit While
            End While

900:
            'linear interpolation for Ib
            IbFinal = i1Prev2 + (i1Prev1 - i1Prev2) / (i2Prev1 - i2Prev2) * (Bias1 - i2Prev2)
            Return

ERROR_LABEL2:
            MsgBox("Current ramp failed: v1 = " & v1Now.ToString & " V, i1 = " & i1.ToString & " mA, i2 = " & i2Now.ToString & " mA", MsgBoxStyle.OkOnly, "PNA Grabber")
            Dim result2 As MsgBoxResult = MsgBox("Do you want to retry the current ramp?", MsgBoxStyle.RetryCancel Or MsgBoxStyle.ApplicationModal, "PNA Grabber")
            If (result2 = MsgBoxResult.Retry) Then

                i1Prev2 = 0
                i1Prev1 = 0
                i2Prev2 = 0
                i2Prev1 = 0
                v1Now = 0
                i2Now = 0
                deltai1 = deltaIbMax
                i1 = 0
                ' Retry restarts from zero current; earlier log lines stay in the file.
                GoTo 200
            Else
                IbFinal = i1
                Return
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reuses the ramp's open session. The voltage compliance is written before the current level.
    ''' C_level is converted from mA to A, and the Output2 current is returned in mA.
    ''' </summary>
    Private Sub FastCurrentControl(ByVal C_level As Double, ByVal Vlimit As Double, ByRef Channel2_Current As Double, ByRef Channel1_Voltage As Double, ByRef IVI As IAgilentU272x2)
        'Keep responses very quick - no CheckError, no extra property calls
        IVI.Outputs("Output1").VoltageLimit = Vlimit
        IVI.Outputs("Output1").CurrentLevel = C_level / 1000
        Channel2_Current = IVI.Outputs("Output2").Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeCurrent) * 1000
        Channel1_Voltage = IVI.Outputs("Output1").Measure(AgilentU272xMeasurementTypeEnum.AgilentU272xMeasurementTypeVoltage)

    End Sub

    Private Sub FastCurrentControlHP(ByVal C_level As Double, ByVal Vlimit As Double, ByRef Channel2_Current As Double, ByRef Channel1_Voltage As Double)
        'Keep responses very quick - no CheckError, no extra property calls
        Dim cmd As String

        ' "CN1" is sent on every step, unlike FastVoltageControlHP. The force then uses the cached
        ' Output1 current range code, with C_level in A and Vlimit in volts.
        cmd = "CN1"
        hp4142Driver.Send(cmd)
        cmd = "DI1," & smu1Crange & "," & C_level / 1000 & "," & Vlimit
        hp4142Driver.Send(cmd)

        ' Reads the Output2 current in mA and then the Output1 voltage. Each read re-sends the
        ' cached NPLC before measuring.
        ReadCurrent("Output2", Channel2_Current)
        ReadVoltage("Output1", Channel1_Voltage)

    End Sub
End Class
