' Reads antenna measurement rows from one or more .csv files and turns them, frequency by
' frequency, into fitted pair-gain models and two-port S-parameters. On the first call
' getRealMatrix loads the files into the shared arrays SParameters, AntennaPositions and Weights,
' keeps baseline copies of the de-embedding networks and draws diagnostic plots. Later calls reuse
' those arrays and only redo the de-embedding and the fits with the current mechanism values.
' myFirst is cleared only at the end of a full pass, so an error return leaves the file loading to
' be redone on the next call. Each frequency's measurements are sorted by range, gated by two
' radius limits, fitted by SeriesFitWithOffsetR, and written into the returned model and
' S-parameter matrices.
Imports Agilent.SA.Vsa ' reference Agilent.SA.Vsa.Interfaces.dll
Imports System.IO
Imports System.Collections.ObjectModel

Imports Complex_Number_Class
Imports System.Xml.Serialization
Imports System.Security.Cryptography.X509Certificates
Partial Public Module PostProcessorModule

    ' used for pair gain post processing

    Partial Public Class Post_PairGain
        Implements ICloneable


        ''' <summary>
        ''' Returns AllModels1 and AllSPs1, plus AllModels2 when myPullDownSelection3 is 1. On any
        ''' input error it sets FatalError and ErrorReport on MechanismList1 and returns the 1x1
        ''' placeholder matrix instead.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            ' this is different from the other programs because the input files are .csv files saved by the program SDR_Software_1
            ' In addition, the plane wave spherical wave correction is (mostly) applied in SDR_Software_1
            ' so there is less to do here.
            Dim DirectoryObjectMember As New RealMatrix(1, 1, "")

            ' File reading, set counting and weighting happen only on the first pass; later calls
            ' reuse SParameters, AntennaPositions, Weights and the two counts.
            If myFirst = True Then

                Dim MeasurementFiles As New System.Collections.ObjectModel.Collection(Of String)
                ' A single file path means one frequency. A directory means one frequency per .csv
                ' file in its top level; subdirectories are not searched.
                If My.Computer.FileSystem.FileExists(myTextBoxContents) Then
                    If System.IO.Path.GetExtension(myTextBoxContents) = ".csv" Then
                        NFrequencies = 1
                        MeasurementFiles.Add(myTextBoxContents)
                    Else
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "Extension of antenna measurement file was not .csv"
                        Return ToArray(DirectoryObjectMember)
                    End If

                ElseIf My.Computer.FileSystem.DirectoryExists(myTextBoxContents) Then
                    Dim filenames As ReadOnlyCollection(Of String)
                    ' File order does not matter, because each file's #FREQ row decides which
                    ' frequency row it fills.
                    filenames = My.Computer.FileSystem.GetFiles(myTextBoxContents, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.csv")
                    If filenames.Count > 0 Then
                        NFrequencies = filenames.Count
                        For Each File As String In filenames
                            MeasurementFiles.Add(File)
                        Next
                    Else
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "Antenna measurement directory did not have any .csv files in it"
                        Return ToArray(DirectoryObjectMember)
                    End If
                Else
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "Could not find directory or antenna measurement file " & myTextBoxContents
                    Return ToArray(DirectoryObjectMember)
                End If

                'each csv file has a bunch of measurements at the same frequency
                If NFrequencies <> MechanismList1.FrequencyList.NRows Then
                    ' Each file fills one row of every per-set matrix, so the file count must
                    ' equal the number of front-panel frequencies.
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "The number of frequencies in the files and from the front panel do not agree."
                    Return ToArray(DirectoryObjectMember)
                End If

                NMeasurementSets = 0
                Dim filename As String
                ' Only the first file is counted, so every file must hold the same number of data
                ' rows, in the same set order.
                filename = MeasurementFiles(0)
                'Open the first file, and count how many measurements are in it.
                Dim comma As String = ","
                'first find out how many measurement sets there are
                Dim currentRow As String()
                Using csvReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(filename)
                    csvReader.HasFieldsEnclosedInQuotes = False
                    csvReader.SetDelimiters(comma)
                    Do Until csvReader.EndOfData
                        currentRow = csvReader.ReadFields
                        ' A data row has a non-empty first field with no "#" in it; InStr returns
                        ' 0 when "#" is absent.
                        If InStr(currentRow(0), "#") = 0 And currentRow(0).Length > 0 Then
                            NMeasurementSets = NMeasurementSets + 1
                        End If
                    Loop
                End Using

                'Pre-allocate the vectors that will hold the sparameters
                ReDim SParameters(NMeasurementSets)
                ReDim SParametersE(NMeasurementSets)
                ReDim AntennaPositions(NMeasurementSets)
                ' ReDim(N) gives indexes 0 to N; only 1 to N are filled, so measurement sets are
                ' 1-based.
                For l = 1 To NMeasurementSets
                    ' S-parameter matrices have a frequency column plus four real/imaginary pairs
                    ' in .s2p order. Position matrices have a frequency column plus six values.
                    SParameters(l) = New RealMatrix(NFrequencies, 9, ".s2p")
                    SParametersE(l) = New RealMatrix(NFrequencies, 9, ".s2p")
                    AntennaPositions(l) = New RealMatrix(NFrequencies, 7, ".complex")
                    SParameters(l).Vector(1) = MechanismList1.FrequencyList
                    SParametersE(l).Vector(1) = MechanismList1.FrequencyList
                    AntennaPositions(l).Vector(1) = MechanismList1.FrequencyList
                Next

                ' Now, read the files, extract the data, and fill in the arrays

                For Each filename In MeasurementFiles
                    Dim CurrentFreqIndex As Integer
                    Dim CurrentMeasureSet As Integer
                    ' Both counters restart per file. Rows before the first matching #FREQ row are
                    ' skipped, and the nth data row of every file lands in set n.
                    CurrentFreqIndex = -1
                    CurrentMeasureSet = 0
                    Using csvReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(filename)
                        csvReader.SetDelimiters(comma)
                        Do Until csvReader.EndOfData
                            currentRow = csvReader.ReadFields
                            If InStr(currentRow(0), "#FREQ:") > 0 Then
                                Dim freq As Double
                                ' Mid from character 7 skips the six-character "#FREQ:" prefix.
                                ' The value is divided by 1e9, so a row "#FREQ:2400000000" gives
                                ' 2.4 to match against the front-panel list.
                                freq = CDbl(Mid(currentRow(0), 7)) / 1.0E9
                                ' get the frequency index
                                For m = 1 To NFrequencies
                                    ' If no list entry is within 1e-9, CurrentFreqIndex keeps its
                                    ' previous value.
                                    If System.Math.Abs(freq - MechanismList1.FrequencyList.Element(m, 1)) < 1.0E-9 Then
                                        CurrentFreqIndex = m
                                    End If
                                Next
                            End If
                            If InStr(currentRow(0), "#") = 0 And currentRow(0).Length > 0 And CurrentFreqIndex > 0 Then
                                CurrentMeasureSet = CurrentMeasureSet + 1
                                ' Fields 2 and 3 are written as the same complex value into both
                                ' transmission slots, columns 4-5 and 6-7. The reflection columns
                                ' stay zero.
                                SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 4) = CDblFromText(currentRow(2))
                                SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 5) = CDblFromText(currentRow(3))
                                SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 6) = CDblFromText(currentRow(2))
                                SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 7) = CDblFromText(currentRow(3))
                                ' Rows with more than 47 fields carry a full two-port. Fields 40
                                ' to 47 then overwrite all eight S-parameter columns, including
                                ' the two pairs just written.
                                If currentRow.Length > 47 Then
                                    SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 2) = CDblFromText(currentRow(40))
                                    SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 3) = CDblFromText(currentRow(41))
                                    SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 4) = CDblFromText(currentRow(42))
                                    SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 5) = CDblFromText(currentRow(43))
                                    SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 6) = CDblFromText(currentRow(44))
                                    SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 7) = CDblFromText(currentRow(45))
                                    SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 8) = CDblFromText(currentRow(46))
                                    SParameters(CurrentMeasureSet).Element(CurrentFreqIndex, 9) = CDblFromText(currentRow(47))

                                End If
                                ' Fields 22 to 24 are scaled by 1/1000 into columns 2 to 4, which
                                ' the weighting step reads as x, y and z. Fields 25 to 27 are
                                ' copied unscaled.
                                AntennaPositions(CurrentMeasureSet).Element(CurrentFreqIndex, 2) = CDblFromText(currentRow(22)) / 1000.0
                                AntennaPositions(CurrentMeasureSet).Element(CurrentFreqIndex, 3) = CDblFromText(currentRow(23)) / 1000.0
                                AntennaPositions(CurrentMeasureSet).Element(CurrentFreqIndex, 4) = CDblFromText(currentRow(24)) / 1000.0

                                AntennaPositions(CurrentMeasureSet).Element(CurrentFreqIndex, 5) = CDblFromText(currentRow(25))
                                AntennaPositions(CurrentMeasureSet).Element(CurrentFreqIndex, 6) = CDblFromText(currentRow(26))
                                AntennaPositions(CurrentMeasureSet).Element(CurrentFreqIndex, 7) = CDblFromText(currentRow(27))
                            End If

                        Loop
                    End Using
                Next

                'set up the weighting factors
                ReDim Weights(NFrequencies)

                ' Weights(i) has one row per set: column 1 is the set number and column 2 the
                ' range; column 3 is not written here. Example: scaled position (3, 4, 0) gives
                ' range sqrt(9 + 16 + 0) = 5.
                For i = 1 To NFrequencies
                    Weights(i) = New RealMatrix(NMeasurementSets, 3, "")
                    For l = 1 To NMeasurementSets
                        Weights(i).Element(l, 1) = l
                        Dim range As Double
                        range = System.Math.Sqrt(System.Math.Pow(AntennaPositions(l).Element(i, 2), 2) + System.Math.Pow(AntennaPositions(l).Element(i, 3), 2) + System.Math.Pow(AntennaPositions(l).Element(i, 4), 2))
                        If range = 0 Then
                            Weights(i).Element(l, 2) = 0.0
                        Else
                            Weights(i).Element(l, 2) = range

                        End If
                        ' A set whose transmission pair in columns 4-5 or in columns 6-7 is
                        ' exactly zero gets weight 0, as does a set at the origin.
                        If (SParameters(l).Element(i, 4) = 0.0 And SParameters(l).Element(i, 5) = 0.0) Or (SParameters(l).Element(i, 6) = 0.0 And SParameters(l).Element(i, 7) = 0.0) Then
                            Weights(i).Element(l, 2) = 0.0
                        End If
                    Next

                Next

            End If
            ' Next, we cascade S-parameters with de-embedding S-parameters.
            ' At this time, we only look at the first set of de-embedding S-parameters.
            ' When we accumulate data from different frequencies for dual frequency analysis,
            ' we can change it to a mechanism, allowing the user to change the de-embedding
            ' S-parameters by changing front panel values.
            Dim A10, A11, A12, A13, A20, A21, A23, A30 As Double

            ' Mechanism values are read on every call, so front-panel changes take effect without
            ' reloading the files. Index 6 is skipped here because it supplies S-parameters rather
            ' than a scalar.
            A10 = MechValues(0).MechanismValue(MechanismList1)
            A11 = MechValues(1).MechanismValue(MechanismList1)
            A12 = MechValues(2).MechanismValue(MechanismList1)
            A13 = MechValues(3).MechanismValue(MechanismList1)
            A20 = MechValues(4).MechanismValue(MechanismList1)
            A21 = MechValues(5).MechanismValue(MechanismList1)
            A23 = MechValues(7).MechanismValue(MechanismList1)
            A30 = MechValues(8).MechanismValue(MechanismList1) ' gain
            Dim B00, B01, B02, rmax1, rmax2, B11 As Double
            B00 = MechValues(9).MechanismValue(MechanismList1)
            B01 = MechValues(10).MechanismValue(MechanismList1)
            B02 = MechValues(11).MechanismValue(MechanismList1)
            rmax1 = MechValues(12).MechanismValue(MechanismList1)
            rmax2 = MechValues(13).MechanismValue(MechanismList1)
            B11 = MechValues(14).MechanismValue(MechanismList1)

            Dim SP1 As RealMatrix
            ' SP1 must be a four-port, since elements up to (4,4) of each frequency's matrix are
            ' read below.
            SP1 = MechValues(6).getSParams(MechanismList1)
            'propagate the matrix to all frequencies, the first column is frequency in Hertz, the second column is a number.
            Dim Spfreq1, Spfreq2, Spfreq3 As RealMatrix
            Spfreq1 = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spfreq2 = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spfreq3 = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Spfreq1.Vector(1) = SP1.Vector(1)
            Spfreq2.Vector(1) = SP1.Vector(1)
            Spfreq3.Vector(1) = SP1.Vector(1)
            Dim Sc As ComplexMatrix
            ' Spfreq1 is the two-port between ports 1 and 3. Spfreq2 is the two-port between ports
            ' 4 and 2, with port 4 as its first port. The same sc1 object is filled for both
            ' assignments.
            For i = 1 To MechanismList1.FrequencyList.NRows
                Sc = SP1.SMatrix(i)
                Dim sc1 As New ComplexMatrix(2, 2)
                sc1.Element(1, 1) = Sc.Element(1, 1)
                sc1.Element(2, 1) = Sc.Element(3, 1)
                sc1.Element(1, 2) = Sc.Element(1, 3)
                sc1.Element(2, 2) = Sc.Element(3, 3)
                Spfreq1.SMatrix(i) = sc1
                sc1.Element(1, 1) = Sc.Element(4, 4)
                sc1.Element(2, 1) = Sc.Element(2, 4)
                sc1.Element(1, 2) = Sc.Element(4, 2)
                sc1.Element(2, 2) = Sc.Element(2, 2)
                Spfreq2.SMatrix(i) = sc1
            Next

            'put in the pair gain antenna S-parameters
            If myFirst Then
                ' On the first pass, copies of the un-inverted two-ports are kept as baselines for
                ' later calls.
                mySP1init = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                mySP1init.Fill(Spfreq1)
                mySP2init = New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                mySP2init.Fill(Spfreq2)

            End If

            ' The current networks are inverted. When myPullDownSelection2 is zero or less, they
            ' are then cascaded with the first-call baselines.
            Spfreq1.Invert()
            Spfreq2.Invert()

            If myPullDownSelection2 <= 0 Then
                Spfreq1 = Spfreq1.CascadeSParameters(mySP1init)
                Spfreq2 = Spfreq2.CascadeSParameters(mySP2init)
            End If
            ' Each set is rebuilt as Spfreq1, then the raw measurement, then Spfreq2. Because
            ' SParametersE is rebuilt from the raw SParameters on every call, corrections do not
            ' pile up across calls.
            For i = 1 To NMeasurementSets
                Spfreq3 = SParameters(i).CascadeSParameters(Spfreq2)
                SParametersE(i) = Spfreq1.CascadeSParameters(Spfreq3)
            Next
            Dim NMechModelsfromMag As Integer = 0

            ' Selections up to Magangcut use complex (phase) fitting with selection+1 terms.
            ' Higher selections fit squared magnitudes with selection-Magangcut terms, so
            ' Magangcut+2 gives 2 terms.
            If myPullDownSelection1 <= Magangcut Then ' factor by phases
                NMechModelsfromMag = myPullDownSelection1 + 1
            Else ' do not use Phases, use Magnitudes
                NMechModelsfromMag = myPullDownSelection1 - Magangcut
            End If
            Dim AllModels1, AllSPs1, AllModels2 As RealMatrix
            ' Column 1 holds frequency, followed by one real/imaginary pair per fitted term, hence
            ' 1 + 2N columns.
            AllModels1 = New RealMatrix(MechanismList1.FrequencyList.NRows, 1 + 2 * NMechModelsfromMag, ".complex")
            AllSPs1 = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            AllModels1.Vector(1) = MechanismList1.FrequencyList
            AllSPs1.Vector(1) = MechanismList1.FrequencyList
            ' Column 1 is set to 1.0 and column 2 to r0 for each frequency; no frequency column is
            ' written.
            AllModels2 = New RealMatrix(MechanismList1.FrequencyList.NRows, 2, ".variables")
            Dim Model2Start As Integer
            Dim x As ComplexMatrix

            Dim y As RealMatrix
            ' Caps the number of terms tried in the diagnostic plots at 6.
            Model2Start = 6
            ' x and y are shared across frequencies and refilled by setupRAndS21 on each pass of
            ' the loop below.
            x = New ComplexMatrix(NMeasurementSets, 1)
            y = New RealMatrix(NMeasurementSets, 1, "")

            For i = 1 To NFrequencies

                Dim k0 As Double
                ' Free-space wavenumber for this row's frequency, passed to the fit and to
                ' getFitFac.
                k0 = 2.0 * System.Math.PI * MechanismList1.FrequencyList.Element(i, 1) / 0.2997925
                Dim r, B20 As Complex

                Dim r0 As Double
                Dim Smatrixfactor As Double
                Dim GR, GT As Double
                r = Nothing
                B20 = Nothing
                Smatrixfactor = 0
                GR = 0
                GT = 0
                ' Called with this frequency's weights. Afterwards y and x are read as the range
                ' and the complex measured value of each set.
                setupRAndS21(NMeasurementSets, Weights(i), y, i, GT, GR, x)
                Dim yindex(NMeasurementSets - 1) As Double
                Dim yi(NMeasurementSets - 1) As Integer
                For u = 1 To NMeasurementSets
                    'Loop Sequence:
                    '1: create an array of indexes and an array of radii
                    yi(u - 1) = u
                    yindex(u - 1) = y.Element(u, 1)
                Next
                ' Array.Sort(keys, items) sorts the ranges ascending and applies the same
                ' reordering to the original set numbers.
                Array.Sort(yindex, yi)
                Dim Nrmingate, Nrmaxgate As Integer
                Nrmingate = 0
                Nrmaxgate = 0
                ' A limit of 0 disables its gate. Example: ranges 0.5, 1, 1.5, 2, 2.5 with rmax1 =
                ' 0.8 and rmax2 = 2.2 give one point below and one above, leaving 3.
                For u = 1 To NMeasurementSets
                    If rmax1 <> 0 Then
                        If y.Element(u, 1) < rmax1 Then
                            Nrmingate = Nrmingate + 1
                        End If
                    End If
                    If rmax2 <> 0 Then
                        If y.Element(u, 1) > rmax2 Then
                            Nrmaxgate = Nrmaxgate + 1
                        End If
                    End If
                Next
                Dim NrmeasSMatrix As Integer
                NrmeasSMatrix = NMeasurementSets - Nrmingate - Nrmaxgate
                Dim yr As RealMatrix
                yr = New RealMatrix(NrmeasSMatrix, 1, "")

                Dim k1 As RealMatrix
                k1 = New RealMatrix(NrmeasSMatrix, 3, "")
                Dim x1 As ComplexMatrix
                x1 = New ComplexMatrix(NrmeasSMatrix, 1)

                Dim x1Indexes(NrmeasSMatrix) As Integer
                For u = 1 To NrmeasSMatrix
                    ' Because the ranges are sorted, the kept points are one contiguous slice that
                    ' starts after the Nrmingate smallest. In the example above that slice is 1,
                    ' 1.5 and 2.
                    yr.Element(u, 1) = yindex(u + Nrmingate - 1)
                    k1.Element(u, 1) = u
                    ' Column 2 is the residual weight r^B11. B11 = 0 weights all points equally,
                    ' and B11 = 2 weights a point at 2 m four times one at 1 m.
                    k1.Element(u, 2) = yr.Element(u, 1) ^ B11
                    ' x1Indexes maps each kept point back to its original set number; its index 0
                    ' is unused.
                    x1Indexes(u) = yi(u + Nrmingate - 1)
                    x1.Element(u, 1) = x.Element(yi(u + Nrmingate - 1), 1) ' The first equals means that there is only one column
                Next

                Dim TotalAbs As Double
                Dim fitq As ComplexMatrix
                fitq = New ComplexMatrix(NrmeasSMatrix, 1)

                Dim CurveStart As Double
                Dim CurveStep As Integer
                Dim CurveStop As Double
                Dim FitThreshold As Double

                ' These settings are passed to SeriesFitWithOffsetR. Option 1 also adds AllModels2
                ' to the returned array.
                If myPullDownSelection3 = 1 Then
                    ' fit a curve with no tau optimization
                    CurveStart = 1.0E-7
                    CurveStep = 1000
                    CurveStop = -0.1
                    FitThreshold = 0.0
                Else
                    CurveStart = 1.0E-7
                    CurveStep = 0
                    CurveStop = 0.0
                    FitThreshold = 0
                End If

                ' Plots are drawn only on the first call, one group per frequency.
                If myFirst Then
                    Dim P1 As New Plot("r (meters)", "Abs(S21) (dB)", "Signal Magnitude" & " (f=" & MechanismList1.FrequencyList.Element(i, 1).ToString & ")", False, 0, 0)
                    Dim P2 As New Plot("r (meters)", "Phase(S21) (degrees)", "Phase Pair Gain" & " (f=" & MechanismList1.FrequencyList.Element(i, 1).ToString & ")", False, 0, 0)
                    Dim P5 As New Plot("r (meters)", "Abs(S21) - Abs(Fit)", "Mag Residual" & " (f=" & MechanismList1.FrequencyList.Element(i, 1).ToString & ")", False, 0, 0)
                    Dim P10 As New Plot("r(meters)", "Residual from Linear Fit (deg)", "Residual of Linear Phase Fit" & " (f=" & MechanismList1.FrequencyList.Element(i, 1).ToString & ")", False, 0, 0)
                    Dim P3 As New Plot("r (meters)", "Abs(S21)^2 (dB)", "Power" & " (f=" & MechanismList1.FrequencyList.Element(i, 1).ToString & ")", False, 0, 0)
                    Dim P7 As New Plot("r (meters)", "Abs(S21)^2 - Abs(Fit)^2", "Pwr Residual" & " (f=" & MechanismList1.FrequencyList.Element(i, 1).ToString & ")", False, 0, 0)

                    ' vectors for results
                    Dim vr1, vres1 As New RealMatrix(NMeasurementSets, 1, "")

                    Dim vYPhase, vAbs3, vYPhase1 As New RealMatrix(NrmeasSMatrix, 1, "")
                    Dim x3 As ComplexMatrix
                    x3 = New ComplexMatrix(NMeasurementSets, 2)
                    Dim vPower3 As New RealMatrix(NrmeasSMatrix, 1, "")

                    Dim vLinFit As ComplexMatrix
                    vLinFit = New ComplexMatrix(NMeasurementSets, 1)
                    Dim vfit3 As New ComplexMatrix(NrmeasSMatrix, 1)
                    Dim param As New ComplexMatrix(2, 1)
                    Dim vLinResid As New RealMatrix(NMeasurementSets, 1, "")
                    Dim vPair1 As New RealMatrix(NMeasurementSets, 1, "")

                    Dim vTerms As New ComplexMatrix(Model2Start, 1)
                    For maset = 1 To NMeasurementSets
                        ' The magnitude-mode formula gives the same dB value, since
                        ' 10*log10(|x|^2) = 20*log10(|x|).
                        vr1.Element(maset, 1) = 20.0 * Math.Log10(Abs(x.Element(maset, 1)))
                        If myPullDownSelection1 > Magangcut Then
                            vr1.Element(maset, 1) = 10.0 * Math.Log10(Abs(x.Element(maset, 1) ^ 2))
                        End If
                        vres1.Element(maset, 1) = Phase(x.Element(maset, 1))
                        ' The phase from Arg is unwrapped, fitted as a straight line in range, and
                        ' plotted as a residual in degrees. x3 is the design matrix, with 1 in
                        ' column 1 and range in column 2.
                        vPair1.Element(maset, 1) = Arg(x.Element(maset, 1))
                        x3.Element(maset, 1) = 1
                        x3.Element(maset, 2) = y.Element(maset, 1)
                    Next
                    Dim Difference As Boolean = False
                    For maset = 1 To NrmeasSMatrix
                        vAbs3.Element(maset, 1) = 20.0 * Math.Log10(Abs(x1.Element(maset, 1)))
                        If myPullDownSelection1 > Magangcut Then
                            vAbs3.Element(maset, 1) = 10.0 * Math.Log10(Abs(x1.Element(maset, 1) ^ 2))
                        End If
                    Next

                    UnWrap(vPair1)
                    P1.AddCurve(y, vr1, "Measurements", -1, -1, Difference, True)
                    P1.AddCurve(yr, vAbs3, "Corrected", -1, -1, Difference, True)
                    P3.AddCurve(y, vr1, "Measurements", -1, -1, Difference, True)
                    P3.AddCurve(yr, vAbs3, "Corrected", -1, -1, Difference, True)


                    If myPullDownSelection1 <= Magangcut Then
                        P2.AddCurve(y, vres1, "Measurements", -1, -1, Difference, True)
                    End If
                    ' param receives the two line coefficients; getLinFit evaluates that line at
                    ' each range.
                    LinearFit(param, vPair1, x3)
                    For maset = 1 To NMeasurementSets
                        vLinFit.Element(maset, 1) = getLinFit(y.Element(maset, 1), param)
                        vLinResid.Element(maset, 1) = (vPair1.Element(maset, 1) - vLinFit.Re(maset, 1)) * (180 / Math.PI)
                    Next
                    P10.AddCurve(y, vLinResid, "Residual of linear fit to phase", -1, -1, Difference, True)


                    ' Fits with 1 up to Model2Start terms, so the plots compare how the residual
                    ' changes with the term count.
                    For nT = 1 To Model2Start ' this determines the number of terms
                        Dim Term1Fit As New ComplexMatrix(nT, 1)
                        ' The r0, r, B20, fitq and Smatrixfactor values used below are those left
                        ' by this call.
                        SeriesFitWithOffsetR(k1, NrmeasSMatrix, nT, i, CurveStop, FitThreshold, CurveStart, Term1Fit, yr, k0, r0, r, x1, B20, A10, A11, A20, A21, A30, B00, B01, B02, A23, Smatrixfactor, CurveStep, TotalAbs, fitq, x1Indexes)
                        vTerms.Element(nT, 1) = Term1Fit.Element(1, 1)

                        Dim vAbs2 As Double
                        ' vAbs2 keeps the magnitude of the leading term before the magnitude-mode
                        ' square root replaces it for the label.
                        vAbs2 = Abs(vTerms.Element(nT, 1))

                        If myPullDownSelection1 > Magangcut Then
                            vTerms.Element(nT, 1) = Sqrt(Abs(vTerms.Element(nT, 1)))
                        End If

                        ' TotalAbs is reset, then summed over the weighted absolute residuals of
                        ' the kept points.
                        TotalAbs = 0

                        For NAF = 1 To NrmeasSMatrix

                            ' In magnitude mode the fit is compared against |x1|^2 using |fitq|^2.
                            ' Otherwise it is compared against |x1| using the complex fitq. Either
                            ' residual is then scaled by r^B11.
                            If myPullDownSelection1 > Magangcut Then
                                ' factor by Mag, squared
                                vfit3.Element(NAF, 1) = getFitFac(yr.Element(NAF, 1) - r0, k0, Term1Fit, Abs(fitq.Element(NAF, 1)) ^ 2)
                                vYPhase.Element(NAF, 1) = 10.0 * Math.Log10(Abs(vfit3.Element(NAF, 1)))
                                vPower3.Element(NAF, 1) = Abs(x1.Element(NAF, 1) ^ 2) - Abs(vfit3.Element(NAF, 1))
                            Else
                                vfit3.Element(NAF, 1) = getFitFac(yr.Element(NAF, 1) - r0, k0, Term1Fit, fitq.Element(NAF, 1))
                                vYPhase.Element(NAF, 1) = 20.0 * Math.Log10(Abs(vfit3.Element(NAF, 1)))
                                vPower3.Element(NAF, 1) = Abs(x1.Element(NAF, 1)) - Abs(vfit3.Element(NAF, 1))
                            End If
                            vPower3.Element(NAF, 1) = vPower3.Element(NAF, 1) * k1.Element(NAF, 2)

                            vYPhase1.Element(NAF, 1) = Phase(vfit3.Element(NAF, 1))
                            TotalAbs = TotalAbs + Abs(vPower3.Element(NAF, 1))

                        Next
                        P1.AddCurve(yr, vYPhase, nT.ToString + " terms, A00= " + vTerms.Element(nT, 1).ToString, -1, -1, Difference, True)
                        P3.AddCurve(yr, vYPhase, nT.ToString + " terms, A00= " + vTerms.Element(nT, 1).ToString, -1, -1, Difference, True)
                        P5.AddCurve(yr, vPower3, nT.ToString + " terms, ResTot= " + TotalAbs.ToString("F5") + " r0 " + r0.ToString("F5"), -1, -1, Difference, True)
                        P7.AddCurve(yr, vPower3, nT.ToString + " terms, ResTot= " + TotalAbs.ToString("F5") + " r0 " + r0.ToString("F5"), -1, -1, Difference, True)
                        If myPullDownSelection1 <= Magangcut Then
                            P2.AddCurve(yr, vYPhase1, nT.ToString + " terms, Abs(A00)= " + vAbs2.ToString("F6"), -1, -1, Difference, True)
                        End If
                    Next
                    ' Phase mode shows the magnitude and residual plots plus phase. Magnitude mode
                    ' shows the power plots. The linear-phase residual is always shown.
                    If myPullDownSelection1 <= Magangcut Then
                        P1.Show()
                        P5.Show()
                    Else
                        P3.Show()
                        P7.Show()
                    End If
                    P10.Show()

                    If myPullDownSelection1 <= Magangcut Then
                        P2.Show()
                    End If

                End If
                Dim Fit2 As ComplexMatrix
                ' The final fit uses the term count chosen by myPullDownSelection1, and its
                ' results are the ones saved.
                Fit2 = New ComplexMatrix(NMechModelsfromMag, 1)

                ' Prepare for saving data ... 
                SeriesFitWithOffsetR(k1, NrmeasSMatrix, NMechModelsfromMag, i, CurveStop, FitThreshold, CurveStart, _
                                     Fit2, yr, k0, r0, r, x1, B20, A10, A11, A20, A21, A30, B00, B01, B02, _
                                     A23, Smatrixfactor, CurveStep, TotalAbs, fitq, x1Indexes)
                ' Term l goes into columns 2l and 2l+1, so terms 1 and 2 fill columns 2-3 and 4-5.
                For l = 1 To Fit2.NRows
                    AllModels1.Element(i, 2 * l) = Fit2.Element(l, 1).Re
                    AllModels1.Element(i, 2 * l + 1) = Fit2.Element(l, 1).Im
                Next
                ' r and B20 are divided by Smatrixfactor and stored in the reflection slots,
                ' columns 2-3 and 8-9. A zero factor gives infinite or NaN doubles rather than an
                ' exception.
                AllSPs1.Element(i, 2) = r.Re / Smatrixfactor
                AllSPs1.Element(i, 3) = r.Im / Smatrixfactor
                AllSPs1.Element(i, 8) = B20.Re / Smatrixfactor
                AllSPs1.Element(i, 9) = B20.Im / Smatrixfactor

                Dim AllSPs1Magnitude As Complex
                AllSPs1Magnitude = Nothing
                ' The leading term gives the transmission value. In magnitude mode it is treated
                ' as a power, so its absolute square root is used and the imaginary part is 0.
                If myPullDownSelection1 <= Magangcut Then
                    AllSPs1Magnitude = Fit2.Element(1, 1)
                Else
                    AllSPs1Magnitude = Math.Sqrt(Abs(Fit2.Element(1, 1)))
                End If
                AllSPs1.Element(i, 4) = AllSPs1Magnitude.Re
                AllSPs1.Element(i, 5) = AllSPs1Magnitude.Im

                ' The same value fills both transmission slots, as when the files were read.
                AllSPs1.Element(i, 6) = AllSPs1Magnitude.Re
                AllSPs1.Element(i, 7) = AllSPs1Magnitude.Im
                AllModels2.Element(i, 1) = 1.0
                AllModels2.Element(i, 2) = r0

            Next
            ' The array has two entries, grown to three only when myPullDownSelection3 is 1.
            Dim Objectval() As Object
            ReDim Objectval(1)
            Objectval(0) = AllModels1
            Objectval(1) = AllSPs1
            If myPullDownSelection3 = 1 Then
                ReDim Preserve Objectval(2)
                Objectval(2) = AllModels2
            End If

            ' Cleared only after a full pass, so later calls skip loading and plotting.
            myFirst = False
            Return Objectval
        End Function


    End Class

End Module
