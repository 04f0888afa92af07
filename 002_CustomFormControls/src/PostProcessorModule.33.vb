' Three post-processor classes share one calling convention: the host passes text box and
' pull-down choices in through the write-only properties, reads names, file extensions and list
' choices from the read-only ones, then calls getRealMatrix with mechanism values, a MechanismList
' and model inputs, and gets back a RealMatrix wrapped by ToArray. Post_AgilentVSA_EVM writes the
' second column of a time-domain input to a temporary text recording, plays it through an Agilent
' VSA measurement and reads up to eleven modulation-quality summaries into an 11-by-2 result.
' Post_CombineFilesWithFrequencyBreakpoint splices two files row by row at a frequency threshold.
' Post_Run_ADS, as shown, only declares its inputs, extensions and result type. Problems the code
' detects are reported through MechanismList1.ErrorReport and FatalError.
Imports Complex_Number_Class
Imports System.IO
Imports System.Math
Imports AlgLibNet2
Partial Public Module PostProcessorModule
#Region "Agilent Post Processor Module"
    Partial Public Class Post_AgilentVSA_EVM
        Implements ICloneable
        ''' <summary>
        ''' Not serialized; it holds the automation application that getRealMatrix creates and then
        ''' drives.
        ''' </summary>
        <NonSerialized()> Private vsaApp As Agilent.SA.Vsa.Application
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' The result has one row per summary metric; column 1 holds the row's own index and column
        ''' 2 the value. A row is written only when its summary arrives without a "*" marker.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            ' The ".variables" tag passed here marks the type of the result data.
            Dim Value As New RealMatrix(11, 2, ".variables")
            Dim StartFreq As Double, StopFreq As Double, SpanFreq As Double, XDelta As Double
            Dim RealDataMatrix As New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")
            ' Only column 2 of this matrix is used, as the time-domain samples written to the
            ' recording.
            RealDataMatrix = CType(MultipleModelInput(0).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            ' The first mechanism value is later written to the measurement's center frequency and
            ' the second to its span, each multiplied by 1e9.
            StartFreq = CType(MechValues(0).MechanismValue(MechanismList1), Double)
            StopFreq = CType(MechValues(1).MechanismValue(MechanismList1), Double)
            ' SpanFreq is not a frequency setting. It is the EVM RMS threshold that ends the retry
            ' loop below. It defaults to 1000 when the second pull-down holds no choice from 1 to
            ' 9, so in that case any EVM value up to 1000 ends the loop after one pass.
            SpanFreq = 1000.0#
            Select Case myPullDownSelection2
                Case 1
                    SpanFreq = 1
                Case 2
                    SpanFreq = 2
                Case 3
                    SpanFreq = 3
                Case 4
                    SpanFreq = 4
                Case 5
                    SpanFreq = 6
                Case 6
                    SpanFreq = 10
                Case 7
                    SpanFreq = 15
                Case 8
                    SpanFreq = 20
                Case 9
                    SpanFreq = 30
            End Select
            ' Sample spacing comes from the first two rows of the frequency list, which here holds
            ' time values. The spacing is assumed to be uniform over the whole list.
            XDelta = MechanismList1.FrequencyList.Element(2, 1) - MechanismList1.FrequencyList.Element(1, 1)
            ' A zero or negative step would make the XDelta and FreqValidMax lines of the
            ' recording invalid. The method therefore returns early with FatalError set and an
            ' unfilled result.
            If XDelta <= 0.0# Then
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "Time spacing <= 0."
                Return ToArray(Value)
            Else
                ' Selections -1 (no choice) and 0 run the analysis, and 1 reports that the module
                ' is unfinished. Any other value skips both branches and returns the unfilled
                ' result.
                Select Case myPullDownSelection1
                    Case -1, 0
                        ' The first call is Create(). Create(True) is used only when the first
                        ' call returns Nothing.
                        vsaApp = Agilent.SA.Vsa.ApplicationFactory.Create()
                        If vsaApp Is Nothing Then
                            vsaApp = Agilent.SA.Vsa.ApplicationFactory.Create(True)
                        End If
                        Dim fname As String
                        Dim fileFormat As String
                        vsaApp.IsVisible = True
                        vsaApp.Title = "Microwave Uncertainty Framework"

                        ' The text box contents are passed to RecallSetup as the setup to load
                        ' before the recording is recalled.
                        vsaApp.RecallSetup(myTextBoxContents)
                        Dim vsaMeas As Agilent.SA.Vsa.Measurement
                        vsaMeas = vsaApp.Measurements.SelectedItem

                        Dim sw As StreamWriter
                        ' A temporary file holds the recording, a tab-separated header followed by
                        ' a "Y" line and one sample per line.
                        fname = My.Computer.FileSystem.GetTempFileName()
                        sw = New StreamWriter(fname)
                        sw.WriteLine("InputZoom" & Chr(9) & "FALSE")
                        sw.WriteLine("InputRefImped" & Chr(9) & "50.0")
                        sw.WriteLine("XStart" & Chr(9) & "0.0")
                        ' List values are divided by 1e9 to give seconds. For example, a spacing
                        ' of 0.1 is written as 1E-10 s.
                        sw.WriteLine("XDelta" & Chr(9) & (XDelta / 1000000000.0).ToString)
                        sw.WriteLine("XDomain" & Chr(9) & "2")
                        sw.WriteLine("XUnit" & Chr(9) & "Sec")
                        sw.WriteLine("YUnit" & Chr(9) & "V")
                        sw.WriteLine("IQ" & Chr(9) & "FALSE")
                        ' The valid bandwidth is the reciprocal of the sample step in seconds. A
                        ' step of 0.1 gives 1E+10 Hz.
                        sw.WriteLine("FreqValidMax" & Chr(9) & (1000000000.0 / XDelta).ToString)
                        sw.WriteLine("FreqValidMin" & Chr(9) & "0.0")
                        sw.WriteLine("TimeString" & Chr(9) & "Mon Aug 19 18:27:27.759 2013")
                        sw.WriteLine("Y")
                        ' One line is written for each row of RealDataMatrix, so the recording
                        ' length follows the input rows and not the frequency list.
                        For Index As Integer = 1 To RealDataMatrix.NRows
                            sw.WriteLine(RealDataMatrix.Element(Index, 2).ToString)
                        Next
                        ' The writer must be closed before RecallFile reads the file, or buffered
                        ' lines could be missing.
                        sw.Close()
                        fileFormat = "TEXT"
                        Try
                            ' The Finally block deletes the temporary file even when RecallFile
                            ' throws. The exception still propagates to the caller.
                            vsaMeas.Input.Recording.RecallFile(fname, fileFormat)
                            ' DoEvents pumps the Windows message queue so the analyzer and the UI
                            ' can process the change before the next setting is applied.
                            System.Windows.Forms.Application.DoEvents()
                        Finally
                            My.Computer.FileSystem.DeleteFile(fname)
                        End Try
                        Dim tmp As Integer
                        tmp = 0
                        ' Each pass applies the frequencies, restarts and then pauses the
                        ' measurement, and rereads the summaries. The loop runs at most three
                        ' passes and stops early once EVM RMS is no longer above the threshold.
                        Do
                            tmp = tmp + 1

                            vsaMeas.Frequency.Center = StartFreq * 1000000000.0
                            System.Windows.Forms.Application.DoEvents()
                            vsaMeas.Frequency.Span = StopFreq * 1000000000.0
                            System.Windows.Forms.Application.DoEvents()
                            vsaMeas.Restart()
                            System.Windows.Forms.Application.DoEvents()
                            vsaMeas.Pause()
                            System.Windows.Forms.Application.DoEvents()
                            ' The summary table read below comes from the trace at index 3 of the
                            ' display's trace collection.
                            vsaApp.Display.Traces.SelectedIndex = 3
                            Dim SelectedTrace As Agilent.SA.Vsa.Trace
                            SelectedTrace = vsaApp.Display.Traces.SelectedItem
                            ' loop through all the summaries, grab the name, value, and units
                            For Each name As String In SelectedTrace.MeasurementData.SummaryNames
                                Dim SummaryValue As Object = SelectedTrace.MeasurementData.Summary(name)
                                Dim unit As String = SelectedTrace.MeasurementData.SummaryUnit(name)
                                ' Row order is fixed by this Select: EvmRms is row 1 through
                                ' IqGainImbalance as row 11. Summary names not listed here are
                                ' ignored.
                                Select Case name
                                    Case "EvmRms"
                                        ' Values whose text contains "*" are skipped, so their
                                        ' rows keep the values from an earlier pass or the
                                        ' matrix's initial contents.
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(1, 2) = CDbl(SummaryValue)
                                            Value.Element(1, 1) = 1
                                        End If
                                    Case "EvmPeak"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(2, 2) = CDbl(SummaryValue)
                                            Value.Element(2, 1) = 2
                                        End If
                                    Case "MagErrRms"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(3, 2) = CDbl(SummaryValue)
                                            Value.Element(3, 1) = 3
                                        End If
                                    Case "MagErrPeak"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(4, 2) = CDbl(SummaryValue)
                                            Value.Element(4, 1) = 4
                                        End If
                                    Case "PhaseErrRms"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(5, 2) = CDbl(SummaryValue)
                                            Value.Element(5, 1) = 5
                                        End If
                                    Case "PhaseErrPeak"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(6, 2) = CDbl(SummaryValue)
                                            Value.Element(6, 1) = 6
                                        End If
                                    Case "SigToNoise"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(7, 2) = CDbl(SummaryValue)
                                            Value.Element(7, 1) = 7
                                        End If
                                    Case "FreqErr"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(8, 2) = CDbl(SummaryValue)
                                            Value.Element(8, 1) = 8
                                        End If
                                    Case "IqOffset"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(9, 2) = CDbl(SummaryValue)
                                            Value.Element(9, 1) = 9
                                        End If
                                    Case "QuadErr"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(10, 2) = CDbl(SummaryValue)
                                            Value.Element(10, 1) = 10
                                        End If
                                    Case "IqGainImbalance"
                                        If InStr(SummaryValue.ToString, "*") = 0 Then
                                            Value.Element(11, 2) = CDbl(SummaryValue)
                                            Value.Element(11, 1) = 11
                                        End If
                                End Select
                            Next
                        Loop While Value.Element(1, 2) > SpanFreq And tmp < 3
                    ' This branch shows a message box, so it blocks until the user closes it, and
                    ' it marks the run fatal.
                    Case 1
                        MsgBox("This module is not yet completed!", MsgBoxStyle.Information, "Microwave Uncertainty Framework Post Processor")
                        MechanismList1.ErrorReport = "This module is not yet completed!"
                        MechanismList1.FatalError = True
                        Return ToArray(Value)
                End Select
                Return ToArray(Value)
            End If
        End Function
    End Class
#End Region '" Agilent Post Processor Module "

#Region "Post_CombineFilesWithFrequencyBreakpoint Post Processor Module"
    ''' <summary>
    ''' Instances are serializable and can be copied with Clone. The merged result keeps the
    ''' low-frequency file's data type.
    ''' </summary>
    <Serializable()>
    Public Class Post_CombineFilesWithFrequencyBreakpoint
        Implements ICloneable

        ''' <summary>
        ''' The three pull-down selections are stored by setPullDownSelections, but getRealMatrix in
        ''' this class does not read them.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1    'CHANGE
        Private myPullDownSelection2 As Integer = -1    'CHANGE
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' The extension is set from the low-frequency file on each getRealMatrix call, so
        ''' getResultExtension returns an empty string until the first call.
        ''' </summary>
        Private myExtension As String = ""

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone makes a shallow copy: the fields are copied and no new objects are
            ' created for them.
            Return Me.MemberwiseClone()
        End Function 'Clone

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' One flag per pull-down list. All three are false.
                Return {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            Get
                ' The entry order matches the MechValues indexes used in getRealMatrix: 0 is the
                ' low file, 1 is the high file and 2 is the breakpoint.
                Return {"Low-frequency measurements", "High-frequency measurements", "Frequency breakpoint (.parameter, GHz)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                'CHANGE according to your needs
                Dim Extensions(0 To 10 + 8 * 2) As String
                Extensions(0) = ".s2p"
                Extensions(1) = ".meas"
                Extensions(2) = ".meas_archive"
                Extensions(3) = ".model"
                Extensions(4) = ".model_archive"
                Extensions(5) = ".cascade"
                Extensions(6) = ".cascade_archive"
                Extensions(7) = ".parameter"
                Extensions(8) = ".raw"
                Extensions(9) = ".nrm"
                Extensions(10) = ".sumofparameters"
                For index As Integer = 1 To 8
                    ' For index N, slots 2N+9 and 2N+10 both receive ".sNp". Index 1 fills slots
                    ' 11 and 12, and index 8 fills slots 25 and 26, so the array's last index of
                    ' 26 is reached exactly.
                    Extensions(2 * index + 9) = ".s" & index.ToString() & "p"
                    Extensions(2 * index + 10) = ".s" & index.ToString() & "p"
                Next index
                Return Extensions
            End Get
        End Property
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim LowFrequencyData As RealMatrix = CType(MechValues(0).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            Dim HighFrequencyData As RealMatrix = CType(MechValues(1).getSParams(MechanismList1), Complex_Number_Class.RealMatrix)
            ' The breakpoint is compared directly with column 1 of the frequency list, so it must
            ' be in the same units as that list.
            Dim FrequencyBreakpoint As Double = CType(MechValues(2).MechanismValue(MechanismList1), Double)
            myExtension = LowFrequencyData.DataType
            ' A column mismatch only records a message without setting FatalError. The merge still
            ' runs with the smaller of the two files' column counts.
            If LowFrequencyData.NCols <> HighFrequencyData.NCols Then
                MechanismList1.ErrorReport = "The number of columns in the two files do not agree."
            End If
            ' Using the smaller column count keeps every Element read in range for both files when
            ' their widths differ.
            Dim NumberColumns As Integer = Min(LowFrequencyData.NCols, HighFrequencyData.NCols)
            Dim Value As New RealMatrix(MechanismList1.FrequencyList.NRows, NumberColumns, "")
            Value.DataType = LowFrequencyData.DataType
            ' Column 1 of the result is the frequency list itself. Only columns 2 onward are
            ' copied from the inputs.
            Value.Vector(1) = MechanismList1.FrequencyList
            ' Rows are matched by index, not by frequency value. Both files must therefore have at
            ' least as many rows as the frequency list, and their rows must line up with it.
            For Row As Integer = 1 To MechanismList1.FrequencyList.NRows
                For Col As Integer = 2 To NumberColumns
                    ' The comparison is inclusive: with a breakpoint of 10, a row at 10 takes the
                    ' low-frequency data and a row at 10.5 takes the high-frequency data.
                    If MechanismList1.FrequencyList.Element(Row, 1) <= FrequencyBreakpoint Then
                        Value.Element(Row, Col) = LowFrequencyData.Element(Row, Col)
                    Else
                        Value.Element(Row, Col) = HighFrequencyData.Element(Row, Col)
                    End If
                Next
            Next
            Return ToArray(Value)
        End Function

        ReadOnly Property setFrequencyList() As Integer
            Get
                ' Returning 0 here selects the "sum of errors" frequency list.
                Return 0    'CHANGE to the element number of the measurement to be used as the frequency list or 0 to use the "sum of errors" frequency list
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1    'CHANGE to the element number of the measurement to be used as the time list or 0 to use the "sum of errors" time list, or -1 for no time list
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            'OPTIONAL - not necessary. Can simply return nothing
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                'OPTIONAL - not necessary. Can simply return nothing
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                'OPTIONAL - not necessary. Can simply return nothing
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value() As Integer)
                ' The incoming array must have at least three elements, or indexing value(2)
                ' throws.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                ' The array has four slots. Only slots 0, 2 and 3 are assigned, so slot 1 is
                ' Nothing.
                Dim tmpString(3) As String
                tmpString(0) = "This post processor merges the data in the first file below or equal to the frequency break point with the data in the second file above the frequency break point."
                tmpString(2) = "Both files should cover the entire frequency range."
                tmpString(2) &= " The default frequency list comes from the first file, but can be overridden with the pull-down menus."
                tmpString(3) = "The module was authored by Jordan Reed."
                Return tmpString
            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                ' The value is the low-frequency file's DataType from the most recent
                ' getRealMatrix call.
                Return myExtension
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Return "Merge high-freqeuncy and low-frequency data."
            End Get
        End Property

        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property setConditionNameList() As String()
            'Used to add condition names to the output file. Can be nothing.
            Get
                Return Nothing
            End Get
        End Property

    End Class 'Post_CombineFilesWithFrequencyBreakpoint
#End Region 'Post_CombineFilesWithFrequencyBreakpoint Post Processor Module

#Region "Post_Run_ADS Post Processor Module"
    <Serializable()>
    Partial Public Class Post_Run_ADS
        Implements ICloneable

        ''' <summary>
        ''' The pull-down selections and text box contents are stored here for use by the class's
        ''' processing code.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' As in the other module, MemberwiseClone gives a shallow copy of the fields.
            Return Me.MemberwiseClone()
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                ' This label tells the user that the text box holds the working directory.
                Return "ADS working directory"
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ReadOnly Property getNameList() As String()
            Get
                ' The returned array has 21
                ' entries: index 0 is the count parameter and indexes 1 to 20 are the wave file
                ' slots. (Indexing the property name inside Get would call the property itself.)
                Dim Names(20) As String
                ' Entry 0 is a .parameter input that gives the count of active wave files. The
                ' remaining twenty entries are wave-file slots.
                Names(0) = "Number of active wave files (.parameter)"
                For index As Integer = 1 To 20
                    Names(index) = "Wave file " & index.ToString() & " (.wnp)"
                Next index
                Return Names
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                ' Only these four extensions are offered for input files, including .w2p for the
                ' wave files.
                Return {".meas", ".meas_archive", ".parameter", ".w2p"}
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                ' Returning 1 takes the frequency list from measurement element 1 rather than from
                ' the "sum of errors" list.
                Return 1    'CHANGE to the element number of the measurement to be used as the frequency list or 0 to use the "sum of errors" frequency list
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1    'CHANGE to the element number of the measurement to be used as the time list or 0 to use the "sum of errors" time list, or -1 for no time list
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            'OPTIONAL - not necessary. Can simply return nothing
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                'OPTIONAL - not necessary. Can simply return nothing
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                'OPTIONAL - not necessary. Can simply return nothing
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value() As Integer)
                ' The incoming array must have at least three elements, or indexing value(2)
                ' throws.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                ' Slots 0, 1, 2 and 4 are assigned and slot 3 is left as Nothing. Slot 2 is built
                ' by concatenation.
                Dim tmpString(4) As String
                tmpString(0) = "This post processor calls ADS with the input .w2p wave files, instructs ADS to find a model, and then saves the model to disk."
                tmpString(1) = "The default frequency list is determined from the first wavefile input to the post processor."
                tmpString(2) = "ADS must be loaded and ready to run the model extraction proceedure before you start the post processor."
                tmpString(2) &= " See the help file on how to set up ADS to preform the model extraction and communicate the result back to this post processor."
                tmpString(4) = "Written by Casey Morgan."
                Return tmpString
            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                ' Unlike the breakpoint module, this result type is fixed and does not depend on
                ' the inputs.
                Return ".variables"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Return "Use ADS to calculate model parameters from .w2p files"
            End Get
        End Property

        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property setConditionNameList() As String()
            'Used to add condition names to the output file. Can be nothing.
            Get
                Return Nothing
            End Get
        End Property

    End Class 'Post_Run_ADS
#End Region 'Post_Run_ADS Post Processor Module

End Module 'PostProcessorModule
