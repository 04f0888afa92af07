' Post-processor classes for a measurement program. One reads a folder of two-port reverberation
' files and maps each through calibrations built from its inputs, then returns the per-frequency
' mean, the mean transmitted power and the spread. Another measures rise and fall times, full
' width at half max, half-max slopes and the peak of an impulse waveform. A third only declares
' settings. The host reads each class's properties to build its form, then hands pull-down
' selections and text box contents to write-only setters that store them in fields, which
' getRealMatrix reads later. The reverb and pulse classes each keep a first-call flag that they
' clear only at the end of a successful run, and the module-level findSlope and max1 helpers serve
' the pulse class.
Imports Agilent.SA.Vsa
Imports Agilent.SA.Plugin.Vsa 'Vsa program specific Agilent.SA.Vsa.dll;Microsoft.VisualC.dll
Imports Agilent.SA.Plugin
Imports System.Math
Imports Agilent.SA.UI
Imports Agilent.SA.UI.VisualControls
Imports System.Windows.Forms
Imports System.IO

Imports Complex_Number_Class
Imports Agilent.SA.Util
Imports Agilent.SA.Vsa.CustomFormControls

Partial Public Module PostProcessorModule

    Partial Public Class Post_AddUncertaintiesToReverb
        Implements ICloneable


        ''' <summary>
        ''' Treats MechValues(0) as a four-port S-parameter set and MechValues(1) as the matrix that
        ''' sizes every output and may serve as switch terms. On the first call it loads and checks
        ''' the files named by the text box pattern into myReverbData. On every call it transforms
        ''' each file and returns mean, mean transmitted power and standard deviation matrices. Any
        ''' failed check sets FatalError with a message and returns the second input through ToArray
        ''' instead.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, _
     ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
     ByVal MultipleModelInput() As Object) As Object()

            Dim Measured As RealMatrix = CType(MechValues(0).getSParams(MechanismList1), RealMatrix)
            Dim MeasuredUncertainty As RealMatrix

            'get the data we need to change into an UncertainitiesList
            MeasuredUncertainty = CType(MechValues(1).getSParams(MechanismList1), RealMatrix)

            ' Validation and loading run only while myFirst is set. It is cleared only after a
            ' full run, so a failed first call is redone in full next time, while later calls
            ' reuse myReverbData without rereading or rechecking.
            If myFirst Then
                If Measured.NPorts <> 4 Then
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "The calibration file was not a .s4p file"
                    Return ToArray(MeasuredUncertainty)
                End If

                ' The last backslash must sit at position 2 or later and before the final
                ' character, so that both a folder and a pattern remain. For "C:\data\*.s2p" (13
                ' characters) it sits at 8, giving folder "C:\data" and pattern "*.s2p".
                If InStrRev(myTextBoxContents, "\") < 2 Or InStrRev(myTextBoxContents, "\") > myTextBoxContents.Length - 1 Then
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "The search string must be of the form C:\data\*.s2p_binary"
                    Return ToArray(MeasuredUncertainty)
                End If

                Dim FolderName As String = Left(myTextBoxContents, InStrRev(myTextBoxContents, "\") - 1)
                Dim SearchPattern As String = Mid(myTextBoxContents, InStrRev(myTextBoxContents, "\") + 1)
                ' Only the top folder is searched. The order of the returned names decides which
                ' file becomes myReverbData(0), whose frequencies later fill column 1 of every
                ' output.
                Dim FileList As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = _
                    My.Computer.FileSystem.GetFiles(FolderName, FileIO.SearchOption.SearchTopLevelOnly, SearchPattern)

                ' Fewer than four matches is fatal, so the mean and spread below are never taken
                ' over fewer than four files.
                If FileList.Count < 4 Then
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "Not enough reverberation data files found"
                    Return ToArray(MeasuredUncertainty)
                End If

                ' ReDim without Preserve discards any set loaded by an earlier failed attempt, so
                ' a retried first call starts afresh.
                ReDim myReverbData(FileList.Count - 1)
                Dim FileCount As Integer = 0
                For Each FileName As String In FileList
                    myReverbData(FileCount) = New RealMatrix(1, 1, "")
                    myReverbData(FileCount).Read(FileName, Nothing)
                    ' Reading stops at the first file that is not two-port. Since myFirst stays
                    ' set, the next call reloads every file.
                    If myReverbData(FileCount).NPorts <> 2 Then
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "The reverberation data file was not a .s2p file"
                        Return ToArray(MeasuredUncertainty)
                    End If
                    FileCount += 1
                Next

                ' Only the first file is compared with Measured; the other loaded files are not
                ' checked against it.
                If myReverbData(0).NRows <> Measured.NRows Then
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "Frequency list must agree with reverberation data"
                    Return ToArray(MeasuredUncertainty)
                End If

                ' Comparing the first, second and last frequency in column 1 catches a differing
                ' start, step or stop without comparing every row.
                If myReverbData(0).Element(1, 1) <> Measured.Element(1, 1) Or _
                   myReverbData(0).Element(2, 1) <> Measured.Element(2, 1) Or _
                   myReverbData(0).Element(Measured.NRows, 1) <> Measured.Element(Measured.NRows, 1) Then
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "Frequency list must agree with reverberation data"
                    Return ToArray(MeasuredUncertainty)
                End If
            End If

            ' This holds Measured's column count, not a port count, so UncertaintiesList takes
            ' Measured's full width.
            Dim NPorts As Integer = Measured.NCols
            Dim DataType As String = Measured.DataType
            ' Nine columns is the .s2p layout: frequency, then the real and imaginary parts of
            ' four S-parameters.
            Dim NColsUncertainity As Integer = 9

            ' The row count comes from Measured's first column, and the matrix is then filled from
            ' Measured.
            Dim UncertaintiesList As New RealMatrix(Measured.Vector(1).NRows, NPorts, DataType)
            UncertaintiesList.Fill(Measured)

            ' A zero first frequency triggers a rebuild of row 1 only. That row becomes all zeros
            ' except for 1s in the columns listed for the port count, and rows 2 onward keep what
            ' was filled from Measured.
            If UncertaintiesList.Element(1, 1) = 0 Then
                'create the input if it is empty
                'the default frequency count will be the length of the
                'calibrationish_frequency file
                For ColumnCount As Integer = 2 To UncertaintiesList.NCols
                    UncertaintiesList.Element(1, ColumnCount) = 0
                Next

                'set the unit responses for ALL the calibrations set ups
                Select Case Measured.NPorts
                    Case 2
                        UncertaintiesList.Element(1, 4) = 1
                        UncertaintiesList.Element(1, 6) = 1
                    Case 4
                        UncertaintiesList.Element(1, 6) = 1
                        UncertaintiesList.Element(1, 18) = 1
                        UncertaintiesList.Element(1, 16) = 1
                        UncertaintiesList.Element(1, 28) = 1
                    Case 6
                        UncertaintiesList.Element(1, 8) = 1 'S11
                        UncertaintiesList.Element(1, 22) = 1 'S22
                        UncertaintiesList.Element(1, 36) = 1 'S33
                        UncertaintiesList.Element(1, 38) = 1 'Leakage sig 1 - Leakage sig 2 out
                        UncertaintiesList.Element(1, 52) = 1 'Leakage sig 1 - Leakage sig 3 out
                        UncertaintiesList.Element(1, 66) = 1 'Leakage sig 2 - Leakage sig 3 out

                    Case 8
                        UncertaintiesList.Element(1, 10) = 1 'S11
                        UncertaintiesList.Element(1, 28) = 1 'S22
                        UncertaintiesList.Element(1, 46) = 1 'S33
                        UncertaintiesList.Element(1, 64) = 1 'S44
                        UncertaintiesList.Element(1, 66) = 1 'Leakage sig 1 - Leakage sig 2 out
                        UncertaintiesList.Element(1, 84) = 1 'Leakage sig 1 - Leakage sig 3 out
                        UncertaintiesList.Element(1, 102) = 1 'Leakage sig 1 - Leakage sig 4 out
                        UncertaintiesList.Element(1, 120) = 1 'Leakage sig 2 - Leakage sig 3 out
                End Select

            End If
            ' When the host sets InitializeFlag, the same matrix becomes the incoming
            ' MechanismList1's pre-solution. With pull-down 2 at selection 2, its switch terms
            ' come from the second input.
            If MechanismList1.InitializeFlag = True Then
                MechanismList1.PreSolution = UncertaintiesList
                'this cals the RF Cal matrix

                If myPullDownSelection2 = 2 Then
                    MechanismList1.SwitchTerms = MeasuredUncertainty
                End If

            End If

            'make a new calibration from the UncertainitiesList
            Dim IdealTool As New MechanismList(MechanismList1.FrequencyList, 6.95, -.01, False, "", 0, False, 0, False, 0, 0, 0, 5, 0.001)
            IdealTool.PreSolution = UncertaintiesList
            If myPullDownSelection2 = 2 Then
                IdealTool.SwitchTerms = MeasuredUncertainty
            End If

            ' All three accumulators take the second input's row count. MeanReverb and
            ' VarianceReverb use the nine-column .s2p layout, while MeanReverbUncertainty has
            ' three columns: column 2 gets data here and column 1 gets frequencies after the loop.
            Dim MeanReverb As New RealMatrix(MeasuredUncertainty.Vector(1).NRows, NColsUncertainity, ".s2p")
            Dim MeanReverbUncertainty As New RealMatrix(MeasuredUncertainty.Vector(1).NRows, 3, ".complex")
            Dim VarianceReverb As New RealMatrix(MeasuredUncertainty.Vector(1).NRows, 9, ".s2p")
            ' Each transformed file is kept so that the variance pass can revisit it once the mean
            ' is known.
            Dim TransformedReverb(myReverbData.Count - 1) As RealMatrix

            For Count As Integer = 0 To myReverbData.Count - 1

                Dim TempReverb As New RealMatrix(MeasuredUncertainty.Vector(1).NRows, NColsUncertainity, ".s2p")
                ' Each file is filled into a fresh nine-column matrix sized by the second input,
                ' and the transforms act on that matrix.
                TempReverb.Fill(myReverbData(Count))

                ' Pull-down 2 picks the transform. -1 or 0 removes MechanismList1 then applies
                ' IdealTool; 1 or 2 applies IdealTool only; 3 removes IdealTool only; 4 applies
                ' MechanismList1 then removes IdealTool; any other value leaves the data as read.
                ' The second argument is True only when pull-down 1 is at selection 0.
                Select Case myPullDownSelection2
                    Case -1, 0
                        TempReverb.UnCalibrate(MechanismList1, (myPullDownSelection1 = 0))
                        TempReverb.Calibrate(IdealTool, (myPullDownSelection1 = 0))
                    Case 1, 2
                        TempReverb.Calibrate(IdealTool, (myPullDownSelection1 = 0))
                    Case 3
                        TempReverb.UnCalibrate(IdealTool, (myPullDownSelection1 = 0))
                    Case 4
                        TempReverb.Calibrate(MechanismList1, (myPullDownSelection1 = 0))
                        TempReverb.UnCalibrate(IdealTool, (myPullDownSelection1 = 0))
                End Select

                ' A data type containing ".w" is converted to S-parameter form, so the sums below
                ' add S-parameter columns.
                If InStr(TempReverb.DataType, ".w") > 0 Then
                    TempReverb = TempReverb.WnP_to_SnP
                End If

                ' The sum also adds column 1, which leaves N times the frequency there. That
                ' column is overwritten with the first file's frequencies after the loop.
                MeanReverb += TempReverb
                TransformedReverb(Count) = TempReverb

                ' Column 2 accumulates half the summed squares of columns 4 to 7, the off-diagonal
                ' terms in .s2p order, i.e. the mean of their squared magnitudes. Example: both
                ' terms at 0.3+0.4j give (0.25+0.25)/2 = 0.25 for that file.
                For RowCount As Integer = 1 To MeanReverbUncertainty.NRows
                    MeanReverbUncertainty.Element(RowCount, 2) = MeanReverbUncertainty.Element(RowCount, 2) + _
                                                                 (Pow(TempReverb.Element(RowCount, 4), 2) + _
                                                                  Pow(TempReverb.Element(RowCount, 5), 2) + _
                                                                  Pow(TempReverb.Element(RowCount, 6), 2) + _
                                                                  Pow(TempReverb.Element(RowCount, 7), 2)) / 2
                Next
            Next

            'now calc the mean and variance of the set of s2p files
            MeanReverb.DataType = ".s2p"
            ' Puts true frequencies into column 1 of all three outputs. The loops below start at
            ' column 2 and never touch it.
            MeanReverb.Vector(1) = myReverbData(0).Vector(1)
            MeanReverbUncertainty.Vector(1) = myReverbData(0).Vector(1)
            VarianceReverb.Vector(1) = myReverbData(0).Vector(1)


            'dalculate the mean first
            Dim scale As Double = 1 / myReverbData.Count
            For RowCount As Integer = 1 To MeanReverb.NRows
                MeanReverbUncertainty.Element(RowCount, 2) = MeanReverbUncertainty.Element(RowCount, 2) * scale
                For ColumnCount As Integer = 2 To MeanReverb.NCols
                    ' Each cell's mean is finished just before its squared deviations are summed
                    ' in the inner loop, so the variance can be built in the same pass.
                    MeanReverb.Element(RowCount, ColumnCount) = MeanReverb.Element(RowCount, ColumnCount) * scale

                    'now get variance
                    For Count As Integer = 0 To myReverbData.Count - 1
                        VarianceReverb.Element(RowCount, ColumnCount) = VarianceReverb.Element(RowCount, ColumnCount) + Pow(TransformedReverb(Count).Element(RowCount, ColumnCount) - MeanReverb.Element(RowCount, ColumnCount), 2)
                    Next

                Next
            Next

            'averge the counts in variance to get standard error
            VarianceReverb.Vector(2) = VarianceReverb.Vector(2) + VarianceReverb.Vector(3)
            ' Together with the previous line this pools real and imaginary deviations: columns 2
            ' and 3 for S11, 8 and 9 for S22, and 4 through 7 for both transmission terms
            ' together.
            VarianceReverb.Vector(8) = VarianceReverb.Vector(8) + VarianceReverb.Vector(9)
            VarianceReverb.Vector(4) = VarianceReverb.Vector(4) + VarianceReverb.Vector(5) + VarianceReverb.Vector(6) + VarianceReverb.Vector(7)

            'varianceReverb
            For RowCount As Integer = 1 To MeanReverb.NRows
                ' Each pool becomes sqrt(sum/N), and the transmission pool is also halved because
                ' it spans two complex terms. Example: N = 4 and an S11 pool of 0.04 give
                ' sqrt(0.25 × 0.04) = 0.1.
                VarianceReverb.Element(RowCount, 2) = Sqrt(scale * VarianceReverb.Element(RowCount, 2))
                VarianceReverb.Element(RowCount, 3) = 0
                VarianceReverb.Element(RowCount, 8) = Sqrt(scale * VarianceReverb.Element(RowCount, 8))
                VarianceReverb.Element(RowCount, 9) = 0
                VarianceReverb.Element(RowCount, 4) = Sqrt(0.5 * scale * VarianceReverb.Element(RowCount, 4))
                VarianceReverb.Element(RowCount, 5) = 0
                ' Imaginary columns are zeroed and column 6 copies column 4, so each S-parameter
                ' carries a single real spread value.
                VarianceReverb.Element(RowCount, 6) = VarianceReverb.Element(RowCount, 4)
                VarianceReverb.Element(RowCount, 7) = 0
            Next

            ' Reached only after a complete run, so later calls skip validation and reuse
            ' myReverbData.
            myFirst = False

            ' Results go out as new matrices of matching shape filled from the work matrices, in
            ' the order mean, mean transmitted power, standard deviation.
            Dim ReturnValues() As Object = {New RealMatrix(MeanReverb.NRows, MeanReverb.NCols, MeanReverb.DataType), _
                                            New RealMatrix(MeanReverbUncertainty.NRows, MeanReverbUncertainty.NCols, MeanReverbUncertainty.DataType), _
                                            New RealMatrix(VarianceReverb.NRows, VarianceReverb.NCols, VarianceReverb.DataType)}
            ReturnValues(0).Fill(MeanReverb)
            ReturnValues(1).Fill(MeanReverbUncertainty)
            ReturnValues(2).Fill(VarianceReverb)
            Return ReturnValues

        End Function
    End Class

    <Serializable()> Public Class Post_PulseParameters
        Implements ICloneable

        ''' <summary>
        ''' Selections stay -1 until setPullDownSelections runs. For selection 1, index 0 of
        ''' getPullDownList1 is the quadratic fit and index 1 the linear fit, matching the nfit
        ''' checks in getRealMatrix.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myDistributionLimits() As Double
        Private myAllowForceNewValues() As Boolean
        Private myForceNewValues() As Boolean
        Private myNewValues() As Double
        Private myModel As Object
        ''' <summary>
        ''' True until the first complete getRealMatrix run, and passed to every crossing search in
        ''' that run.
        ''' </summary>
        Private myFirstTime As Boolean = True

        ''' <summary>
        ''' Deep copy by serializing the whole object into memory and reading it back. Every field
        ''' must be serializable, and the stream is rewound to its start before deserializing.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim MemStream As New MemoryStream()
            Dim Formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Formatter.Serialize(MemStream, Me)
            MemStream.Seek(0, SeekOrigin.Begin)
            Return Formatter.Deserialize(MemStream)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' One flag for each of the three pull-downs.
                Return New Boolean() {False, False, False}
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                ' These four inputs are read by getRealMatrix as MechValues(0) to MechValues(3),
                ' in this order.
                Return New String() {"Signal with impulse (.waveform)", _
                                     "Number of points we use to interpolate the crossing times (.parameter)", _
                                     "Scalling factor to apply to waveform (e.g. 1, .parameter)", _
                                     "Offset to add to waveform (e.g. 0, .parameter)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".waveform", ".meas", ".parameter"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Quadratic fit (nfit>=3)", "Linear fit (nfit>=2)"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' Index 0 centres the fitting window on the mean of the crossings and 1 midway
                ' between the first and last, as findSlope's Centering argument.
                Return New String() {"Center fit on mean of threshold crossings", "Center fit on last and first threshold crossings"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' The setter needs an array of at least three elements.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor finds the rise time, fall time, and full-width half max of an impulse.", _
                                     Nothing, _
                                     "The results are ordered as 10-90% rise and fall times,  20-80% rise and fall times, 30-70%  rise and fall times, full-width half-max, rising and falling slopes at half max, maximum pulse amplitude.", _
                                     Nothing, _
                                     "The default input times are set by the waveform. Override the times with the Run>Set Input Frequencies (or times) pull-down menu.", _
                                     Nothing, _
                                     "Written by Alex Morgan and Sam Carter."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".variables"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Calculate impulse parameters."
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Reads a three-column waveform (time in column 1, amplitude in column 2) and three
        ''' numbers, then returns a 10-row table. Column 1 of each row holds its index and column 2
        ''' its value, in the order getDescription gives. On bad input it sets FatalError and
        ''' returns the table with nothing filled in.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, _
     ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
     ByVal MultipleModelInput() As Object) As Object()

            Dim Waveform As RealMatrix = CType(MechValues(0).getSParams(MechanismList1), RealMatrix)
            Dim Times As New RealMatrix(Waveform.NRows, 1, "")
            Times = Waveform.Vector(1)
            Dim Amplitudes As New RealMatrix(Waveform.NRows, 1, "")
            Amplitudes = Waveform.Vector(2)
            ' CInt rounds a fractional nfit to the nearest integer before the minimum check below.
            Dim NFit As Integer = CInt(MechValues(1).MechanismValue(MechanismList1))
            Dim ScaleFactor As Double = CDbl(MechValues(2).MechanismValue(MechanismList1))
            Dim Offset As Double = CDbl(MechValues(3).MechanismValue(MechanismList1))
            Dim Results As New RealMatrix(10, 2, ".variables")

            ' The column count is the only test that the first input is a waveform.
            If Waveform.NCols <> 3 Then
                MechanismList1.ErrorReport = "The first input must be a waveform."
                MechanismList1.FatalError = True
                Return ToArray(Results)
            End If

            ' Other selections, including the initial -1, skip the nfit check.
            Select Case myPullDownSelection1
                Case 0
                    If NFit < 3 Then
                        MechanismList1.ErrorReport = "nfit must be at least 3 for quadratic fit."
                        MechanismList1.FatalError = True
                        Return ToArray(Results)
                    End If
                Case 1
                    If NFit < 2 Then
                        MechanismList1.ErrorReport = "nfit must be at least 2 for linear fit."
                        MechanismList1.FatalError = True
                        Return ToArray(Results)
                    End If
            End Select

            ' The offset is added before scaling, so amplitude 2 with offset 1 and factor 3
            ' becomes 9. The loop is skipped for the neutral pair 1 and 0.
            If ScaleFactor <> 1 Or Offset <> 0 Then
                For RowCount As Integer = 1 To Amplitudes.NRows
                    Amplitudes.Element(RowCount, 1) = ScaleFactor * (Amplitudes.Element(RowCount, 1) + Offset)
                Next
            End If

            Dim Level As Double
            Dim Crossing1 As Double
            Dim Crossing2 As Double

            ' Rows 1 to 6 hold rise and fall times for levels 0.1, 0.2 and 0.3. With edge -1 the
            ' Level crossing is subtracted from the 1 - Level crossing, and with edge 1 the order
            ' is reversed, so for a single-peaked pulse both are the later crossing minus the
            ' earlier.
            Level = 0.1
            Crossing1 = findtrImp_wls2(Times, Amplitudes, Level, NFit, -1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Crossing2 = findtrImp_wls2(Times, Amplitudes, 1 - Level, NFit, -1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Results.Element(1, 1) = 1
            Results.Element(1, 2) = Crossing2 - Crossing1
            Crossing1 = findtrImp_wls2(Times, Amplitudes, Level, NFit, 1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Crossing2 = findtrImp_wls2(Times, Amplitudes, 1 - Level, NFit, 1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Results.Element(2, 1) = 2
            Results.Element(2, 2) = Crossing1 - Crossing2

            Level = 0.2
            Crossing1 = findtrImp_wls2(Times, Amplitudes, Level, NFit, -1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Crossing2 = findtrImp_wls2(Times, Amplitudes, 1 - Level, NFit, -1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Results.Element(3, 1) = 3
            Results.Element(3, 2) = Crossing2 - Crossing1
            Crossing1 = findtrImp_wls2(Times, Amplitudes, Level, NFit, 1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Crossing2 = findtrImp_wls2(Times, Amplitudes, 1 - Level, NFit, 1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Results.Element(4, 1) = 4
            Results.Element(4, 2) = Crossing1 - Crossing2

            Level = 0.3
            Crossing1 = findtrImp_wls2(Times, Amplitudes, Level, NFit, -1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Crossing2 = findtrImp_wls2(Times, Amplitudes, 1 - Level, NFit, -1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Results.Element(5, 1) = 5
            Results.Element(5, 2) = Crossing2 - Crossing1
            Crossing1 = findtrImp_wls2(Times, Amplitudes, Level, NFit, 1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Crossing2 = findtrImp_wls2(Times, Amplitudes, 1 - Level, NFit, 1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Results.Element(6, 1) = 6
            Results.Element(6, 2) = Crossing1 - Crossing2

            ' At 0.5, 1 - Level is also 0.5, so row 7 subtracts the rising-edge half-max crossing
            ' from the falling-edge one, giving the full width at half max.
            Level = 0.5
            Crossing1 = findtrImp_wls2(Times, Amplitudes, Level, NFit, -1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Crossing2 = findtrImp_wls2(Times, Amplitudes, 1 - Level, NFit, 1, myPullDownSelection1, myPullDownSelection2, myFirstTime)
            Results.Element(7, 1) = 7
            Results.Element(7, 2) = Crossing2 - Crossing1

            ' Rows 8 and 9 are the slopes at half max on the rising and falling edges. findSlope
            ' ignores pull-down 1 and always fits a straight line.
            Crossing1 = findSlope(Times, Amplitudes, Level, NFit, -1, myPullDownSelection2)
            Results.Element(8, 1) = 8
            Results.Element(8, 2) = Crossing1
            Crossing2 = findSlope(Times, Amplitudes, 1 - Level, NFit, 1, myPullDownSelection2)
            Results.Element(9, 1) = 9
            Results.Element(9, 2) = Crossing2

            Results.Element(10, 1) = 10
            ' Row 10 is the peak of the amplitudes after scaling and offset.
            Results.Element(10, 2) = max1(Amplitudes)

            ' Cleared only after a successful run; the early error returns leave it set.
            myFirstTime = False
            Return ToArray(Results)

        End Function
    End Class

#Region "PDP old files"

    <Serializable()> Partial Public Class Post_PDP
        Implements ICloneable

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' Same in-memory serialize and deserialize round trip as the pulse class, giving a deep
        ''' copy.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim MemStream As New MemoryStream()
            Dim Formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Formatter.Serialize(MemStream, Me)
            MemStream.Seek(0, SeekOrigin.Begin)
            Return Formatter.Deserialize(MemStream)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Scattering-parameter measurements of the channel"
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property
    End Class

#End Region

    ' Slope of an impulse edge where it crosses Level times the peak amplitude: a straight line fitted by least
    ' squares to NFit samples around the crossing. Edge -1 is the rising edge (before the peak), 1 the falling edge
    ' (after it). Centering 0 centres the samples on the mean of the threshold crossings on that edge, 1 midway
    ' between the first and last crossing. Times and Amplitudes are single-column matrices of the same length.
    Public Function findSlope(ByVal Times As RealMatrix, ByVal Amplitudes As RealMatrix, ByVal Level As Double, _
                              ByVal NFit As Integer, ByVal Edge As Integer, ByVal Centering As Integer) As Double
        Dim N As Integer = Amplitudes.NRows
        Dim Peak As Double = max1(Amplitudes)
        ' PeakRow is the first row holding the peak value, so a flat top is split at its first
        ' sample.
        Dim PeakRow As Integer = 1
        For Row As Integer = 1 To N
            If Amplitudes.Element(Row, 1) = Peak Then PeakRow = Row : Exit For
        Next
        Dim Threshold As Double = Level * Peak
        ' The rising edge spans rows 1 to PeakRow and the falling edge PeakRow to N, so the peak
        ' row belongs to both.
        Dim FirstRow As Integer = If(Edge < 0, 1, PeakRow)
        Dim LastRow As Integer = If(Edge < 0, PeakRow, N)
        Dim Crossings As New List(Of Integer)
        For Row As Integer = FirstRow To LastRow - 1
            ' A product of deviations at or below zero marks a crossing between Row and Row+1, and
            ' Row is stored. Example: 0.4 and 0.6 around a 0.5 threshold give -0.01. A sample
            ' exactly on the threshold zeroes both neighbouring products, so it is listed twice.
            If (Amplitudes.Element(Row, 1) - Threshold) * (Amplitudes.Element(Row + 1, 1) - Threshold) <= 0 Then Crossings.Add(Row)
        Next
        ' NaN is returned when the edge never reaches the threshold.
        If Crossings.Count = 0 Then Return Double.NaN
        Dim Center As Integer
        ' Math.Round rounds halves to even. Crossings 10 and 15 give 12.5, hence a centre of 12;
        ' crossings 10, 12 and 15 average 12.33, also 12.
        If Centering = 1 Then
            Center = CInt(Math.Round((Crossings(0) + Crossings(Crossings.Count - 1)) / 2))
        Else
            Center = CInt(Math.Round(Crossings.Average()))
        End If
        ' The window holds NFit samples, but at least 2 and at most N.
        Dim Count As Integer = Math.Max(2, Math.Min(NFit, N))
        ' The window is centred on Center, then shifted to stay within rows 1 to N. Example: with
        ' N = 100 and Count = 5, Center 50 gives rows 48 to 52, while Center 99 gives rows 96 to
        ' 100.
        Dim Start As Integer = Math.Min(Math.Max(1, Center - (Count - 1) \ 2), N - Count + 1)
        Dim MeanT As Double = 0, MeanA As Double = 0
        For Row As Integer = Start To Start + Count - 1
            MeanT += Times.Element(Row, 1) / Count
            MeanA += Amplitudes.Element(Row, 1) / Count
        Next
        ' The ordinary least-squares slope Sxy / Sxx over the window, in amplitude units per time
        ' unit.
        Dim Sxy As Double = 0, Sxx As Double = 0
        For Row As Integer = Start To Start + Count - 1
            Sxy += (Times.Element(Row, 1) - MeanT) * (Amplitudes.Element(Row, 1) - MeanA)
            Sxx += (Times.Element(Row, 1) - MeanT) ^ 2
        Next
        Return Sxy / Sxx
    End Function

    ' The largest value in the first column of a matrix.
    Public Function max1(ByVal Values As RealMatrix) As Double
        Dim Result As Double = Values.Element(1, 1)
        ' Starts from row 1, so the matrix needs at least one row; a later row replaces the result
        ' only when strictly larger.
        For Row As Integer = 2 To Values.NRows
            If Values.Element(Row, 1) > Result Then Result = Values.Element(Row, 1)
        Next
        Return Result
    End Function

End Module
