' Fits measured pair-gain data, read from .csv files, to models that depend on distance and angle,
' and returns the fit coefficients together with derived two-port S-parameters. On the first call,
' getRealMatrix reads either one file or every top-level .csv file in a directory. It fills
' per-set S-parameter and position matrices and per-frequency weights, and stores reference
' snapshots of the input. This state lives in class fields and is reused on later calls; myFirst
' is cleared at the end of each call. Every call splits a four-port input into two two-ports,
' inverts them, cascades them around each measurement and then runs a weighted linear fit per
' frequency, with getFit evaluating the fitted model for the plots.
Imports System.IO
Imports Complex_Number_Class
Partial Public Module PostProcessorModule
    Partial Public Class Post_PairGain_old
        Implements ICloneable
        ''' <summary>
        ''' Returns {FittingParameters, SDerived}. Any setup failure instead sets FatalError and
        ''' ErrorReport on MechanismList1 and returns a 1x1 matrix. MechValues(0) and (1) supply
        ''' angles, and MechValues(3) supplies the four-port S-parameters.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim myError As New RealMatrix(1, 1, "")
            Dim r As Double
            Dim Theta As Double
            Dim Phi As Double
            ' File reading, weight building and the snapshots happen only while myFirst is True,
            ' so later calls depend on the fields filled here.
            If myFirst Then
                '---Form 1:  Get number of files with various antenna parameters and magnitudes.
                Dim FileNames As New ObjectModel.Collection(Of String)
                If My.Computer.FileSystem.FileExists(myTextBoxContents) Then
                    ' A single file is allowed only with a .csv extension and stands for exactly
                    ' one frequency.
                    If Path.GetExtension(myTextBoxContents) = ".csv" Then
                        NFrequencies = 1
                        FileNames.Add(myTextBoxContents)
                    Else
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "Extension of antenna measurement file was not .csv"
                        Return ToArray(myError)
                    End If
                Else
                    If My.Computer.FileSystem.DirectoryExists(myTextBoxContents) Then
                        Dim singleFile As ObjectModel.ReadOnlyCollection(Of String)
                        ' One file per frequency: the count of .csv files found becomes
                        ' NFrequencies, and subfolders are not searched.
                        singleFile = My.Computer.FileSystem.GetFiles(myTextBoxContents, FileIO.SearchOption.SearchTopLevelOnly, "*.csv")
                        If singleFile.Count > 0 Then
                            NFrequencies = singleFile.Count
                            For Each FoundFile As String In singleFile
                                FileNames.Add(FoundFile)
                            Next FoundFile
                        Else
                            MechanismList1.FatalError = True
                            MechanismList1.ErrorReport = "Antenna measurement directory did not have any .csv files in it"
                            Return ToArray(myError)
                        End If
                    Else
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "Could not find directory or antenna measurement file " & myTextBoxContents
                        Return ToArray(myError)
                    End If
                End If
                ' The file count must equal the row count of the frequency list, because rows are
                ' later matched by index mf.
                If NFrequencies <> CType(MechanismList1.FrequencyList, RealMatrix).NRows Then
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "The number of frequencies in the files and from the front panel do not agree."
                    Return ToArray(myError)
                End If
                '---Form 2:  Read antenna measurement file.
                NMeasurementSets = 0
                Dim InfileName As String = FileNames(0)
                Dim Dels As String = ","
                Dim StrArray() As String
                Using MyReader As New FileIO.TextFieldParser(InfileName)
                    MyReader.SetDelimiters(Dels)
                    While Not MyReader.EndOfData
                        StrArray = MyReader.ReadFields()
                        ' InStr returns 0 when "#" is absent, so this counts rows whose first
                        ' field is non-empty and contains no "#". The count comes from the first
                        ' file only.
                        If InStr(StrArray(0), "#") = 0 And StrArray(0).Length > 0 Then
                            NMeasurementSets += 1
                        End If
                    End While
                End Using
                ' ReDim(N) gives indices 0..N. Index 0 is left unused, and sets are addressed
                ' 1..NMeasurementSets.
                ReDim SParameters(NMeasurementSets)
                ReDim SParametersE(NMeasurementSets)
                ReDim AntennaPositions(NMeasurementSets)
                For n As Integer = 1 To NMeasurementSets
                    ' Each set gets one row per frequency. Column 1 is the frequency list and the
                    ' remaining columns hold real and imaginary parts.
                    SParameters(n) = New RealMatrix(NFrequencies, 9, ".s2p")
                    SParametersE(n) = New RealMatrix(NFrequencies, 9, ".s2p")
                    AntennaPositions(n) = New RealMatrix(NFrequencies, 7, ".complex")
                    SParameters(n).Vector(1) = MechanismList1.FrequencyList
                    SParametersE(n).Vector(1) = MechanismList1.FrequencyList
                    AntennaPositions(n).Vector(1) = MechanismList1.FrequencyList
                Next n
                For Each InfileName In FileNames
                    ' FrequencyIndex stays -1 until a "#FREQ:" row matches, so data rows before it
                    ' are ignored. MeasurementSIndex restarts at 0 for each file, so each file's
                    ' data rows fill sets 1, 2, ... in order.
                    Dim FrequencyIndex As Integer = -1
                    Dim MeasurementSIndex As Integer = 0
                    Using MyReader As New FileIO.TextFieldParser(InfileName)
                        MyReader.SetDelimiters(Dels)
                        While Not MyReader.EndOfData
                            StrArray = MyReader.ReadFields()
                            If InStr(StrArray(0), "#FREQ:") > 0 Then
                                ' Mid(...,7) takes the text after the six-character "#FREQ:" tag.
                                ' The value is scaled by 1e-9 and matched to a frequency-list
                                ' entry within 1e-9.
                                Dim FNew As Double = Mid(StrArray(0), 7) / 1.0E+09
                                For mf As Integer = 1 To NFrequencies
                                    If Math.Abs(FNew - CType(MechanismList1.FrequencyList, RealMatrix).Element(mf, 1)) < 1.0E-09 Then FrequencyIndex = mf
                                Next mf
                            End If
                            If InStr(StrArray(0), "#") = 0 And StrArray(0).Length > 0 And FrequencyIndex > 0 Then
                                MeasurementSIndex += 1
                                ' Without cross-polarization fields, fields 2 and 3 are copied
                                ' into both column pairs 4/5 and 6/7.
                                SParameters(MeasurementSIndex).Element(FrequencyIndex, 4) = CDblFromText(StrArray(2))
                                SParameters(MeasurementSIndex).Element(FrequencyIndex, 5) = CDblFromText(StrArray(3))
                                SParameters(MeasurementSIndex).Element(FrequencyIndex, 6) = CDblFromText(StrArray(2))
                                SParameters(MeasurementSIndex).Element(FrequencyIndex, 7) = CDblFromText(StrArray(3))
                                ' With more than 34 fields, columns 2 to 9 are taken from fields
                                ' 34 to 38 and 40 to 42, overwriting the values in columns 4 to 7
                                ' written above.
                                If StrArray.Length > 34 Then     '---There is cross-polarization terms
                                    SParameters(MeasurementSIndex).Element(FrequencyIndex, 2) = CDblFromText(StrArray(34))
                                    SParameters(MeasurementSIndex).Element(FrequencyIndex, 3) = CDblFromText(StrArray(35))
                                    SParameters(MeasurementSIndex).Element(FrequencyIndex, 4) = CDblFromText(StrArray(36))
                                    SParameters(MeasurementSIndex).Element(FrequencyIndex, 5) = CDblFromText(StrArray(37))
                                    SParameters(MeasurementSIndex).Element(FrequencyIndex, 6) = CDblFromText(StrArray(38))
                                    SParameters(MeasurementSIndex).Element(FrequencyIndex, 7) = CDblFromText(StrArray(40))
                                    SParameters(MeasurementSIndex).Element(FrequencyIndex, 8) = CDblFromText(StrArray(41))
                                    SParameters(MeasurementSIndex).Element(FrequencyIndex, 9) = CDblFromText(StrArray(42))
                                End If
                                ' Fields 22 to 24 are divided by 1000 before being used as the x,
                                ' y, z position. Fields 25 to 27 are stored unscaled.
                                AntennaPositions(MeasurementSIndex).Element(FrequencyIndex, 2) = CDblFromText(StrArray(22)) / 1000
                                AntennaPositions(MeasurementSIndex).Element(FrequencyIndex, 3) = CDblFromText(StrArray(23)) / 1000
                                AntennaPositions(MeasurementSIndex).Element(FrequencyIndex, 4) = CDblFromText(StrArray(24)) / 1000
                                AntennaPositions(MeasurementSIndex).Element(FrequencyIndex, 5) = CDblFromText(StrArray(25))
                                AntennaPositions(MeasurementSIndex).Element(FrequencyIndex, 6) = CDblFromText(StrArray(26))
                                AntennaPositions(MeasurementSIndex).Element(FrequencyIndex, 7) = CDblFromText(StrArray(27))
                            End If
                        End While
                    End Using
                Next InfileName
                ReDim Weights(NFrequencies)
                For mf As Integer = 1 To NFrequencies
                    ' Weights(mf) column 1 is the set index and column 2 the weight, equal to the
                    ' distance r. A zero weight excludes that set from the fit loop.
                    Weights(mf) = New RealMatrix(NMeasurementSets, 3, "")
                    For n As Integer = 1 To NMeasurementSets
                        Weights(mf).Element(n, 1) = n
                        r = Math.Sqrt(AntennaPositions(n).Element(mf, 2) ^ 2 + AntennaPositions(n).Element(mf, 3) ^ 2 + AntennaPositions(n).Element(mf, 4) ^ 2)
                        If r = 0 Then
                            Weights(mf).Element(n, 2) = 0
                        Else
                            Weights(mf).Element(n, 2) = r
                        End If
                        ' In VB, And binds tighter than Or, so this reads (col4=0 And col5=0) Or
                        ' (col6=0 And col7=0). A set whose real and imaginary parts in either
                        ' column pair are both zero gets weight 0.
                        If SParameters(n).Element(mf, 4) = 0 And SParameters(n).Element(mf, 5) = 0 Or SParameters(n).Element(mf, 6) = 0 And SParameters(n).Element(mf, 7) = 0 Then Weights(mf).Element(n, 2) = 0
                    Next n
                Next mf
            End If  'First time through
            Dim Theta0 As Double = CDbl(MechValues(0).MechanismValue(MechanismList1))
            Dim Phi0 As Double = CDbl(MechValues(1).MechanismValue(MechanismList1))
            Dim Psi0 As Double = CDbl(MechValues(0).MechanismValue(MechanismList1))
            '---Take the SParameters from the first input
            Dim SP1in As RealMatrix = CType(MechValues(3).getSParams(MechanismList1), RealMatrix)
            Dim SP1E As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Dim SP2E As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            Dim SPMid As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SP1E.Vector(1) = SP1in.Vector(1)
            SP2E.Vector(1) = SP1in.Vector(1)
            SPMid.Vector(1) = SP1in.Vector(1)
            For mf As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' BigS is read as a four-port matrix. Entries (1,1), (3,1), (1,3) and (3,3) form
                ' the first two-port.
                Dim BigS As ComplexMatrix = SP1in.SMatrix(mf)
                Dim LittleS As New ComplexMatrix(2, 2)
                LittleS.Element(1, 1) = BigS.Element(1, 1)
                LittleS.Element(2, 1) = BigS.Element(3, 1)
                LittleS.Element(1, 2) = BigS.Element(1, 3)
                LittleS.Element(2, 2) = BigS.Element(3, 3)
                SP1E.SMatrix(mf) = LittleS
                ' The second two-port uses ports 4 and 2 in that order, so BigS(4,4) becomes its
                ' (1,1) entry.
                LittleS.Element(1, 1) = BigS.Element(4, 4)
                LittleS.Element(2, 1) = BigS.Element(2, 4)
                LittleS.Element(1, 2) = BigS.Element(4, 2)
                LittleS.Element(2, 2) = BigS.Element(2, 2)
                SP2E.SMatrix(mf) = LittleS
            Next mf
            ' The first call keeps un-inverted copies of both two-ports, and later calls combine
            ' against these snapshots.
            If myFirst Then
                mySP1init = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                mySP1init.Fill(SP1E)
                mySP2init = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                mySP2init.Fill(SP2E)
            End If
            SP1E.Invert()
            SP2E.Invert()
            ' With selection 2 at its default of -1 or at 0, the inverted current two-ports are
            ' cascaded with the first-call snapshots.
            If myPullDownSelection2 <= 0 Then
                SP1E = SP1E.CascadeSParameters(mySP1init)
                SP2E = SP2E.CascadeSParameters(mySP2init)
            End If

            ' Each corrected set is SP1E, then the measurement, then SP2E, cascaded in that order.
            For n As Integer = 1 To NMeasurementSets
                SPMid = SParameters(n).CascadeSParameters(SP2E)
                SParametersE(n) = SP1E.CascadeSParameters(SPMid)
            Next n
            ' Selection 1 picks the basis size: -1, 0 and 3 give 4 terms, 1 and 4 give 8, 2 and 5
            ' give 10.
            Dim nb As Integer = 0
            Select Case myPullDownSelection1
                Case -1, 0, 3
                    nb = 4
                Case 1, 4
                    nb = 8
                Case 2, 5
                    nb = 10
            End Select
            ' Each complex coefficient takes two columns after the frequency column. With nb = 4
            ' that is 1 + 2*4 = 9 columns, and coefficient np goes to columns 2np and 2np+1 (np =
            ' 4 gives columns 8 and 9).
            Dim FittingParameters As New RealMatrix(MechanismList1.FrequencyList.NRows, 1 + 2 * nb, ".complex")
            Dim SDerived As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            FittingParameters.Vector(1) = MechanismList1.FrequencyList
            SDerived.Vector(1) = MechanismList1.FrequencyList
            Dim p As New ComplexMatrix(nb, 1)
            Dim basis As New ComplexMatrix(NMeasurementSets, nb)
            Dim Zmeas As New ComplexMatrix(NMeasurementSets, 1)
            Dim Z1 As New ComplexMatrix(NMeasurementSets, 1)
            Dim rv As New RealMatrix(NMeasurementSets, 1, "")
            Dim ZFit As Complex_Number_Class.Complex = Nothing
            Dim li As New Complex_Number_Class.Complex(0, 1)
            For mf As Integer = 1 To NFrequencies
                ' k0 scales r in the phase term exp(-i k0 r) that is used both in the fit and in
                ' getFit.
                Dim k0 As Double = 2 * Math.PI * CType(MechanismList1.FrequencyList, RealMatrix).Element(mf, 1) / 0.2997925
                Dim ra As Complex_Number_Class.Complex = Nothing, Ra2 As Complex_Number_Class.Complex = Nothing
                Dim Norm As Double = 0, rmax As Double = 0, rmin As Double = 0
                For n As Integer = 1 To NMeasurementSets
                    If Weights(mf).Element(n, 2) > 0 Then
                        r = Math.Sqrt(AntennaPositions(n).Element(mf, 2) ^ 2 + AntennaPositions(n).Element(mf, 3) ^ 2 + AntennaPositions(n).Element(mf, 4) ^ 2)
                        rv.Element(n, 1) = r
                        If r > rmax Then rmax = r
                        ' rmin starts at 0, so the first included distance seeds it and later ones
                        ' can only lower it.
                        If rmin = 0 Then rmin = r
                        If r < rmin Then rmin = r
                        ' The reference model exp(-i k0 r)/r. The measurement is divided by it, so
                        ' the basis fits only the leftover variation.
                        ZFit = Exp(-li * k0 * r) / r
                        ' The measured value is the average of the two column pairs 4/5 and 6/7,
                        ' as real and imaginary parts.
                        Zmeas.Element(n, 1) = toComplex(0.5 * (SParametersE(n).Element(mf, 4) + SParametersE(n).Element(mf, 6)), 0.5 * (SParametersE(n).Element(mf, 5) + SParametersE(n).Element(mf, 7)))
                        ' Selections 3, 4 and 5 fit magnitudes only, dropping the phase of both
                        ' the model and the measurement.
                        If myPullDownSelection1 > 2 Then
                            ZFit = Abs(ZFit)
                            Zmeas.Element(n, 1) = Abs(Zmeas.Element(n, 1))
                        End If
                        Z1.Element(n, 1) = (Zmeas.Element(n, 1) / ZFit)
                        ' Angles come from asin of x/r and y/r, so they lie within -pi/2..pi/2.
                        Theta = Math.Asin(AntennaPositions(n).Element(mf, 2) / r)
                        Phi = Math.Asin(AntennaPositions(n).Element(mf, 3) / r)
                        ' ra and Ra2 are r-weighted sums, divided by Norm later. For example,
                        ' values a at r=1 and b at r=3 average to (a+3b)/4.
                        ra += toComplex(SParametersE(n).Element(mf, 2), SParametersE(n).Element(mf, 3)) * r
                        Ra2 += toComplex(SParametersE(n).Element(mf, 8), SParametersE(n).Element(mf, 9)) * r
                        Norm += r
                        Select Case myPullDownSelection1
                            Case -1, 0, 3
                                basis.Element(n, 1) = toComplex(1, 0)
                                ' Basis for selections -1, 0 and 3: powers 1, 1/r, 1/r^2 and
                                ' 1/r^3. For r=2 the row is 1, 0.5, 0.25, 0.125.
                                basis.Element(n, 2) = toComplex(1 / r, 0)
                                basis.Element(n, 3) = toComplex(1 / r ^ 2, 0)
                                basis.Element(n, 4) = toComplex(1 / r ^ 3, 0)
                            Case 4, 1  '---Fit in variables that are independent of magnitude and phase angle change.
                                basis.Element(n, 1) = toComplex(1, 0)
                                basis.Element(n, 2) = toComplex(Theta, 0)
                                basis.Element(n, 3) = toComplex(Theta * Theta, 0)
                                basis.Element(n, 4) = toComplex(Phi, 0)
                                basis.Element(n, 5) = toComplex(Phi * Phi, 0)
                                basis.Element(n, 6) = toComplex(1 / r, 0)
                                basis.Element(n, 7) = toComplex(1 / r ^ 2, 0)
                                basis.Element(n, 8) = toComplex(1 / r ^ 3, 0)
                            Case 5
                        End Select
                    End If
                Next n
                ' A weighted least-squares solve fills p from Z1 and basis, using the weights in
                ' column 2 of Weights(mf).
                LinearFit(p, Z1, basis, Weights(mf))
                For np As Integer = 1 To p.NRows
                    FittingParameters.Element(mf, 2 * np) = p.Element(np, 1).Re
                    FittingParameters.Element(mf, 2 * np + 1) = p.Element(np, 1).Im
                Next np
                SDerived.Element(mf, 2) = ra.Re / Norm
                SDerived.Element(mf, 3) = ra.Im / Norm
                SDerived.Element(mf, 8) = Ra2.Re / Norm
                SDerived.Element(mf, 9) = Ra2.Im / Norm
                Dim Zout As Complex_Number_Class.Complex = Nothing
                Select Case myPullDownSelection1 '---Get output response.
                    Case -1, 0, 3    '---Fit of data to circular wave front.  Return the coefficient 
                        ' For the distance-only model, the output is the constant coefficient, the
                        ' value the fit approaches as r grows.
                        Zout = p.Element(1, 1)
                    Case 1, 4    '---Return the normalized fit to a model with complex Phase and Magnitude variation.
                        ' The angle model is evaluated at Theta0 and Phi0 with its 1/r terms left
                        ' out.
                        Zout = p.Element(1, 1) + p.Element(2, 1) * Theta0 + p.Element(3, 1) * Theta0 * Theta0 + p.Element(4, 1) * Phi0 + p.Element(5, 1) * Phi0 * Phi0
                    Case 5
                End Select
                SDerived.Element(mf, 4) = Zout.Re
                SDerived.Element(mf, 5) = Zout.Im
                SDerived.Element(mf, 6) = Zout.Re
                SDerived.Element(mf, 7) = Zout.Im
                ' Plots are drawn only on the first call, three per frequency: magnitude, phase,
                ' and the difference between measurement and fit.
                If myFirst Then
                    Dim P1E As Plot = New Plot("r (meters)", "Magnitude pair gain (dB)", "Pair gain (f=" & CType(MechanismList1.FrequencyList, RealMatrix).Element(mf, 1).ToString & ")", False, 0, 0)
                    Dim p2E As Plot = New Plot("r (meters)", "Phase pair gain (degrees)", "Pair gain (f=" & CType(MechanismList1.FrequencyList, RealMatrix).Element(mf, 1).ToString & ")", False, 0, 0)
                    Dim p3E As Plot = New Plot("r (meters)", "Differences in pair gain", "Pair gain (f=" & CType(MechanismList1.FrequencyList, RealMatrix).Element(mf, 1).ToString & ")", False, 0, 0)
                    Dim MagdB As New RealMatrix(NMeasurementSets, 1, ""), PhaseD As New RealMatrix(NMeasurementSets, 1, "")
                    Dim MagDiff As New RealMatrix(NMeasurementSets, 1, ""), PhaseDiff As New RealMatrix(NMeasurementSets, 1, "")
                    For n As Integer = 1 To NMeasurementSets
                        MagdB.Element(n, 1) = 20 * Math.Log10(Abs(Zmeas.Element(n, 1)))
                        PhaseD.Element(n, 1) = Phase(Zmeas.Element(n, 1))
                        Dim ZF1 As New Complex_Number_Class.Complex
                        ZF1 = getFit(rv.Element(n, 1), Theta0, Phi0, Psi0, k0, p)
                        ' Dividing the measurement by the full fitted model gives the residual, in
                        ' dB and in phase.
                        MagDiff.Element(n, 1) = 20 * Math.Log10(Abs(Zmeas.Element(n, 1) / ZF1))
                        PhaseDiff.Element(n, 1) = Phase(Zmeas.Element(n, 1) / ZF1)
                    Next n
                    P1E.AddCurve(rv, MagdB, "Measurements", -1, -1, False, True)
                    p2E.AddCurve(rv, PhaseD, "Measurements", -1, -1, False, True)
                    p3E.AddCurve(rv, MagDiff, "Magnitude (dB)", -1, -1, False, True)
                    p3E.AddCurve(rv, PhaseDiff, "Phase (degrees)", -1, -1, False, True)
                    Dim rf As New RealMatrix(10000, 1, ""), MagF As New RealMatrix(10000, 1, ""), PhaseF As New RealMatrix(10000, 1, "")
                    For nf As Integer = 1 To 10000
                        ' 10000 evenly spaced distances from rmin to rmax. For rmin=1 and rmax=2,
                        ' the step is 1/9999, so nf=2 gives about 1.0001.
                        rf.Element(nf, 1) = rmin + (rmax - rmin) * (nf - 1) / (10000 - 1)
                        Dim ZF1 As New Complex_Number_Class.Complex
                        ZF1 = getFit(rf.Element(nf, 1), Theta0, Phi0, Psi0, k0, p)
                        MagF.Element(nf, 1) = 20 * Math.Log10(Abs(ZF1))
                        PhaseF.Element(nf, 1) = Phase(ZF1)
                    Next nf
                    P1E.AddCurve(rf, MagF, "Fit", -1, -1, False, True)
                    p2E.AddCurve(rf, PhaseF, "Fit", -1, -1, False, True)
                    P1E.Show()
                    p2E.Show()
                    p3E.Show()
                End If
            Next mf
            Dim Result() As Object = New Object() {FittingParameters, SDerived}
            ' Clearing myFirst makes later calls reuse the loaded measurements, weights and
            ' snapshots.
            myFirst = False
            Return Result
        End Function
        ''' <summary>
        ''' Evaluates the fitted polynomial for the chosen selection at distance r, then multiplies
        ''' by exp(-i k0 r)/r so it can be compared with Zmeas directly.
        ''' </summary>
        Private Function getFit(ByVal r As Double, ByVal Theta0 As Double, ByVal Phi0 As Double, ByVal Psi0 As Double, ByVal k0 As Double, ByRef p As ComplexMatrix) As Complex_Number_Class.Complex
            Dim Zfit As New Complex_Number_Class.Complex(0, 0)
            Dim ZR As New Complex_Number_Class.Complex
            ZR = Exp(toComplex(0.0#, -k0 * r)) / r
            Select Case myPullDownSelection1
                Case -1, 0, 3    '---Fit of data to circular wave front.  Return the coefficient 
                    ' With p = (1,2,0,0) and r = 2, the polynomial is 1 + 2/2 = 2 before it is
                    ' multiplied by ZR.
                    Zfit = p.Element(1, 1) + p.Element(2, 1) / r + p.Element(3, 1) / r ^ 2 + p.Element(4, 1) / r ^ 3
                Case 1, 4    '---Return the normalized fit to a model with complex Phase and Magnitude variation.
                    Zfit = p.Element(1, 1) + p.Element(2, 1) * Theta0 + p.Element(3, 1) * Theta0 * Theta0 + p.Element(4, 1) * Phi0 + p.Element(5, 1) * Phi0 * Phi0 + p.Element(6, 1) / r + p.Element(7, 1) / r ^ 2 + p.Element(8, 1) / r ^ 3
                Case 5
            End Select
            Zfit *= ZR
            Return Zfit
        End Function
        ''' <summary>
        ''' An empty field gives 0, so missing CSV columns read as zero. Non-numeric text makes CDbl
        ''' throw.
        ''' </summary>
        Private Function CDblFromText(ByVal Text As String) As Double
            CDblFromText = 0.0#
            If Text.Length > 0 Then CDblFromText = CDbl(Text)
        End Function
    End Class

    <Serializable()> Partial Public Class Post_PairGain
        Implements ICloneable
        ''' <summary>
        ''' The -1 defaults select the four-term distance basis and turn on cascading with the
        ''' snapshots.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1, myPullDownSelection2 As Integer = -1, myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private FileExtensions() As String
        ''' <summary>
        ''' True until the first getRealMatrix call finishes. It gates file loading, snapshot
        ''' capture and plotting.
        ''' </summary>
        Private myFirst As Boolean = True, myFirst2 As Boolean = True
        Private NMeasurementSets As Integer = 0, NFrequencies As Integer = 0
        ''' <summary>
        ''' Arrays indexed 1..NMeasurementSets, each holding one row per frequency.
        ''' </summary>
        Private SParameters() As RealMatrix
        Private SParametersE() As RealMatrix
        Private AntennaPositions() As RealMatrix
        ''' <summary>
        ''' One entry per frequency, with column 2 holding each set's fit weight.
        ''' </summary>
        Private Weights() As RealMatrix
        Private mySP1init As RealMatrix = Nothing
        Private mySP2init As RealMatrix = Nothing
        Private Magangcut As Integer = 5
#Region " ICloneable "

        ''' <summary>
        ''' Makes a copy by binary-serializing the object into memory and deserializing it again.
        ''' Seek rewinds the stream so Deserialize reads from the start.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As New MemoryStream
            Dim fmt As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            fmt.Serialize(ms, Me)
            ms.Seek(0, SeekOrigin.Begin)
            Return fmt.Deserialize(ms)
        End Function

#End Region

#Region " Properties "

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                ' Always True: all measurements are handled together in one call.
                Return True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return "File or directory with antenna measurements"
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                ' Holds the file or directory path that the first getRealMatrix call reads.
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' Three False values, so no pull-down selection asks for a reset.
                Return {False, False, False}
            End Get
        End Property

#End Region

    End Class


End Module
