' Fits a physical model's forced mechanism values to a measured 2x2 scattering-parameter matrix
' with alglib's Levenberg-Marquardt minimizer (minlm). The first call loads the model or cascade
' XML file named in myTextBoxContents, builds a separate MechanismList for it, and turns each
' forced mechanism into a scaled optimization variable held in fields that persist across calls.
' Every call then picks the fitting rows from the FMin/FMax bounds, sizes the residual count from
' the selected S-parameter mode, runs the optimizer with function2_fvec as the residual callback,
' and evaluates the model at the result. Measured rows replace model rows inside the replace
' window, and the first call also writes a variable-name list and shows magnitude and phase
' comparison plots.
Imports System.Xml
Imports Complex_Number_Class

Partial Public Module PostProcessorModule

    Partial Public Class Post_FitMeasuredDataBetter
        Implements ICloneable

        ''' <summary>
        ''' MechValues(0) supplies the measured matrix through getSParams, and MechValues(1) to (4)
        ''' supply the fit and replace frequency bounds. Errors are reported by setting ErrorReport
        ''' and FatalError on MechanismList1 and returning a one-element array. On success the
        ''' result holds the fitted matrix, a variable table and one matrix per variable.
        ''' </summary>
        Public Function getRealMatrix(MechValues() As Object, MechanismList1 As MechanismList, MultipleModelInput() As Object) As Object()
            Me.myRealMatrix0 = MechValues(0).getSParams(MechanismList1)
            Dim FMin As Double = MechValues(1).MechanismValue(MechanismList1)
            Dim FMax As Double = MechValues(2).MechanismValue(MechanismList1)
            Dim FReplaceMin As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim FReplaceMax As Double = MechValues(4).MechanismValue(MechanismList1)

            ' Nine columns are frequency plus real and imaginary pairs; the plots below label
            ' column pairs 2/3 as S11, 4/5 as S21, 6/7 as S12 and 8/9 as S22.
            If Me.myRealMatrix0.NCols <> 9 Then
                MechanismList1.ErrorReport = "The first input to the PELSALIO Physical-Model-Fit Post Processor was not a 2x2 scattering-parameter matrix"
                MechanismList1.FatalError = True
                Return ToArray(Me.myRealMatrix0)
            Else
                ' Loading and variable setup run only while myFirstTime is True. It is cleared
                ' only near the end of a full pass, so any early return leaves it set and the next
                ' call repeats the loading.
                If Me.myFirstTime Then
                    If Not My.Computer.FileSystem.FileExists(Me.myTextBoxContents) Then
                        MechanismList1.ErrorReport = "The model " & Me.myTextBoxContents & " does not exist!"
                        MechanismList1.FatalError = True
                        Return ToArray(New RealMatrix(myRealMatrix0.NRows, 9, ""))
                    Else
                        'Change path of part and mechanism files:
                        Dim TempString1 As String = IO.Path.GetExtension(Me.myTextBoxContents).ToLower
                        ' Only the four model and cascade extensions are accepted, so the Select
                        ' Case below always assigns myModel.
                        If TempString1 <> ".model" And TempString1 <> ".model_archive" And TempString1 <> ".cascade" And TempString1 <> ".cascade_archive" Then
                            MechanismList1.ErrorReport = "The file " & Me.myTextBoxContents & " does not have the correct extension."
                            MechanismList1.FatalError = True
                            Return ToArray(New RealMatrix(myRealMatrix0.NRows, 9, ""))
                        End If
                        Dim Document1 As New XmlDocument
                        Document1.Load(Me.myTextBoxContents)
                        ' Paths are corrected and the menu is expanded before mechanisms are read,
                        ' so both the mechanism reader and the model constructor see the adjusted
                        ' XML.
                        MenuModule.CorrectPaths(Document1, Me.myTextBoxContents)
                        MenuModule.ExpandXMLMenu(Document1, False)
                        Dim Ancestor As XmlElement = Document1.DocumentElement()

                        ' The model gets its own mechanism list but shares the caller's frequency
                        ' list, EpsEff and DLLPath, so model and measurement are evaluated on the
                        ' same frequencies.
                        Dim MechanismList2 As New MechanismList(MechanismList1.FrequencyList, 6.95, -0.01, MechanismList1.IsMonteCarloSimulation, "", 0, False, 0, False, 0, 0, 0, 5, 0.001)
                        MechanismList2.EpsEff = MechanismList1.EpsEff
                        ExternalReadInMechanismsFromXML(Ancestor, MechanismList2)
                        MechanismList2.CalibrationEngineWillForceValues = True
                        MechanismList2.DLLPath = MechanismList1.DLLPath
                        Me.myMechanismListModel = MechanismList2
                        ' These four arrays are indexed in parallel by mechanism position.
                        ' AllowForceNewValue decides which mechanisms become optimization
                        ' variables, and NewValue gives their starting values.
                        Me.myDistributionLimits = MechanismList2.DistributionLimit
                        Me.myAllowForceNewValues = MechanismList2.AllowForceNewValue
                        Me.myNewValues = MechanismList2.NewValue
                        Me.myMechanismNames = MechanismList2.ListOfNames

                        Select Case IO.Path.GetExtension(Me.myTextBoxContents).ToLower
                            Case ".model", ".model_archive"
                                Me.myModel = New ModelSupport(Document1, MechanismList1.DLLPath, -1)
                            Case ".cascade", ".cascade_archive"
                                Me.myModel = New CascadeSupport(Document1, MechanismList1.DLLPath, -1)
                        End Select
                        ' Counts the forced mechanisms, which sets the number of optimization
                        ' variables and the size of every per-variable array below.
                        Me.myForcedValuesCount = 0
                        For mm = 0 To Me.myAllowForceNewValues.Count - 1
                            If Me.myAllowForceNewValues(mm) = True Then
                                Me.myForcedValuesCount = Me.myForcedValuesCount + 1
                            End If
                        Next
                        ' With no forced mechanisms there is nothing to optimize. The user sees a
                        ' message box and the caller also gets a fatal error.
                        If Me.myForcedValuesCount = 0 Then
                            MsgBox("Error: No mechanisms were set up to be forced. Cannot do optimization.", MsgBoxStyle.Exclamation, "Fit Measured Data")
                            MechanismList1.ErrorReport = "No mechanisms were set up to be forced. Cannot do optimization."
                            MechanismList1.FatalError = True
                            Return ToArray(New RealMatrix(myRealMatrix0.NRows, 9, ""))
                        End If
                        ' These arrays are filled in ascending mechanism order, so variable k is
                        ' always the k-th forced mechanism. The loops that write results back and
                        ' name the variables rely on that same order.
                        ReDim Me.myX(Me.myForcedValuesCount - 1)
                        ReDim Me.myXDistLimit(Me.myForcedValuesCount - 1)
                        ReDim Me.myScales(Me.myForcedValuesCount - 1)
                        ReDim Me.myMechanismNamesThatChange(Me.myForcedValuesCount - 1)
                        Dim ForcedIndex As Integer = -1
                        Dim FirstWarning As Boolean = False
                        For n = 0 To Me.myAllowForceNewValues.Count - 1
                            If Me.myAllowForceNewValues(n) = True Then
                                ForcedIndex = ForcedIndex + 1
                                Me.myX(ForcedIndex) = Me.myNewValues(n)
                                Me.myMechanismNamesThatChange(ForcedIndex) = Me.myMechanismNames(n)
                                Me.myXDistLimit(ForcedIndex) = Me.myDistributionLimits(n)
                                ' Scale is |limit| + |value|, and the optimizer works on
                                ' value/scale so variables of very different size behave alike.
                                ' For example, a value of 2e-9 with a limit of 1e-9 gives a scale
                                ' of 3e-9 and a scaled start of about 0.667. When both are zero
                                ' the scale falls back to 1, and only the first such case is
                                ' warned about.
                                Me.myScales(ForcedIndex) = Math.Abs(Me.myDistributionLimits(n)) + Math.Abs(Me.myNewValues(n))
                                If Me.myScales(ForcedIndex) = 0 Then
                                    Me.myScales(ForcedIndex) = 1
                                    If Not FirstWarning Then
                                        MsgBox("Warning: Distribution limit for forced mechanism " & Me.myMechanismNames(n) & " is zero." & vbCrLf & "Don't know how to set scale for this variable." & vbCrLf & "Optimizer will likely fail.", MsgBoxStyle.Exclamation, "Fit Measured Data")
                                        FirstWarning = True
                                    End If
                                End If
                            End If
                        Next
                        Dim InitialMatrix As New RealMatrix(myRealMatrix0.NRows, 9, "")
                        ' The model is evaluated once with the freshly read list before
                        ' InitializeFlag is cleared on the next line.
                        InitialMatrix = Me.myModel.getSParams(Me.myMechanismListModel)
                        Me.myMechanismListModel.InitializeFlag = False    'This sets all the IntitializeFlags and so should only be done once

                    End If
                End If


                'BeginOptimization

                Dim StartingPoint() As Double
                ' The optimizer starts from scaled values. On later calls myX still holds the
                ' first call's fitted values, so each new fit starts from that earlier result
                ' rather than from the file.
                ReDim StartingPoint(Me.myForcedValuesCount - 1)
                For i = 0 To Me.myForcedValuesCount - 1
                    StartingPoint(i) = Me.myX(i) / Me.myScales(i)
                Next
                Dim NumberOfVariables As Integer = Me.myForcedValuesCount
                ' myPullDownSelection2 turns on exactly one stopping test at 1e-10: 0 is the
                ' gradient, 1 the function change, 2 the step size. With maxits 0 alglib sets no
                ' iteration cap. If the selection is outside 0 to 2, all tolerances stay zero and
                ' alglib chooses its own default stop.
                Dim epsg As Double = 0.0
                If Me.myPullDownSelection2 = 0 Then epsg = 0.0000000001
                Dim epsf As Double = 0
                If Me.myPullDownSelection2 = 1 Then epsf = 0.0000000001
                Dim epsx As Double = 0
                If Me.myPullDownSelection2 = 2 Then epsx = 0.0000000001
                Dim maxits As Integer = 0

                Dim state As alglib.minlmstate = New alglib.minlmstate()
                Dim rep As alglib.minlmreport = New alglib.minlmreport()

                ' mMax ends as the last row with frequency <= FMax, or NRows if no row qualifies.
                ' mMin ends as the last row with frequency < FMin, or 1 if none. For example, rows
                ' at 1 to 5 GHz with FMin 2 and FMax 4 give mMin 1 and mMax 4, so there are 4
                ' rows.
                Me.mMax = Me.myRealMatrix0.NRows
                Me.mMin = 1
                For index As Integer = 1 To Me.myRealMatrix0.NRows
                    If Me.myRealMatrix0.Element(index, 1) <= FMax Then mMax = index
                    If Me.myRealMatrix0.Element(index, 1) < FMin Then mMin = index
                Next

                ' Each selected S-parameter adds two residuals per row. Mode 3 uses four
                ' S-parameters, modes 0 and 4 use two, and modes 1, 2, 5 and 6 use one. With the 4
                ' rows above, mode 3 gives m = 32. This count must match the number of values
                ' function2_fvec writes.
                Dim m As Integer = Me.mMax - Me.mMin + 1  'm = number of residuals = number of frequency points ( x2 for phase plus magnitude)
                Select Case Me.myPullDownSelection1
                    Case 0, 4  'optimize all S-parameters
                        m = 4 * m
                    Case 1, 2, 5, 6   'optimize one S-parameter (single-port)
                        m = 2 * m
                    Case 3   'Optimize two S-parameters (reciprocal reflection-transmission).
                        m = 8 * m
                    Case Else
                        'this should never happen
                End Select
                ' m was already computed before this clamp, so an inverted window gives m <= 0 and
                ' is rejected by the check below.
                If Me.mMin > Me.mMax Then Me.mMin = Me.mMax

                'specify minimal number of frequency points as 2.
                If m < 2 Then
                    MechanismList1.ErrorReport = "No frequencies available for fitting; fit not performed."
                    MechanismList1.FatalError = True
                    Return ToArray(Me.myRealMatrix0)
                End If


                'alglib, this routine needs to know the number m of residuals that it needs to compute, that is, it needs to know the length of the array passed to function2_fvec
                alglib.minlmcreatev(NumberOfVariables, m, StartingPoint, 0.001, state)
                ' minlmcreatev was given no Jacobian and a difference step of 0.001 in scaled
                ' units, so alglib estimates derivatives numerically from the residual vector
                ' alone.
                alglib.minlmsetcond(state, epsg, epsf, epsx, maxits)

                ' alglib calls function2_fvec repeatedly with candidate scaled vectors.
                ' minlmresults then overwrites StartingPoint with the best vector it found; rep is
                ' filled but not read here.
                alglib.minlmoptimize(state, AddressOf function2_fvec, Nothing, Nothing)
                alglib.minlmresults(state, StartingPoint, rep)

                ' Only the first call stores the fitted values back into myX, which is what later
                ' calls start from.
                If Me.myFirstTime Then
                    For loopVariable As Integer = 0 To Me.myForcedValuesCount - 1
                        Me.myX(loopVariable) = StartingPoint(loopVariable) * Me.myScales(loopVariable)
                    Next
                End If

                'Calculate the best fit:
                Dim VariableCount As Integer
                VariableCount = -1
                ' For each forced mechanism, the unscaled fitted value is written into the model
                ' list and the force flag is set; all other flags are False. Row k+1 of Variables
                ' holds index k and its fitted value. The loop variable reuses the name m, whose
                ' residual count is no longer needed.
                Dim ForceArray(Me.myAllowForceNewValues.Count - 1) As Boolean
                Dim Variables As New RealMatrix(Me.myForcedValuesCount, 2, ".variables")
                For m = 0 To Me.myAllowForceNewValues.Count - 1
                    ForceArray(m) = False
                    If Me.myAllowForceNewValues(m) = True Then
                        VariableCount = VariableCount + 1
                        myMechanismListModel.NewValue(m) = StartingPoint(VariableCount) * Me.myScales(VariableCount)
                        ForceArray(m) = True
                        Variables.Element(VariableCount + 1, 1) = VariableCount
                        Variables.Element(VariableCount + 1, 2) = StartingPoint(VariableCount) * Me.myScales(VariableCount)
                    End If
                Next
                ' Assigning the flag array makes the model evaluation below use the fitted
                ' NewValue entries for the forced mechanisms.
                myMechanismListModel.ForceNewValue = ForceArray

                ' The preset frequency column is not kept, because the matrix returned by
                ' getSParams two lines down replaces DummyMatrix.
                Dim DummyMatrix As New RealMatrix(Me.myRealMatrix0.NRows, 9, ".s2p") 'It might be easier to keep only 5 values for each part of the Touchstone file rather than the original 9.
                DummyMatrix.Vector(1) = Me.myRealMatrix0.Vector(1)
                DummyMatrix = Me.myModel.getSParams(Me.myMechanismListModel)
                ' Rows whose frequency lies within [FReplaceMin, FReplaceMax], both ends included,
                ' take the measured S-matrix; all other rows keep the model values. For example,
                ' with bounds of 1 and 2, rows at 1 and 2 GHz become measured and a row at 3 GHz
                ' stays modeled.
                For kk = 1 To Me.myRealMatrix0.NRows
                    If Me.myRealMatrix0.Element(kk, 1) >= FReplaceMin And Me.myRealMatrix0.Element(kk, 1) <= FReplaceMax Then
                        DummyMatrix.SMatrix(kk) = Me.myRealMatrix0.SMatrix(kk)
                    End If
                Next
                'Write out comparison plot the first time it's called
                If Me.myFirstTime Then
                    ' The StreamWriter replaces any existing file. Each line holds the variable
                    ' index and mechanism name, in the same order as the Variables rows and the
                    ' output matrices.
                    Dim FullPathName As String = MechanismList1.SaveDirectory & "\" & "OptimizedMechanismNames.txt"
                    Dim OutStream As New IO.StreamWriter(FullPathName)
                    OutStream.WriteLine("! List of optimized mechanism names and thier indices for " & Me.myTextBoxContents)
                    For i = 0 To Me.myForcedValuesCount - 1
                        OutStream.WriteLine(i.ToString & vbTab & Me.myMechanismNamesThatChange(i))
                    Next
                    OutStream.Close()
                    ' Frequency is set to the last row's frequency only when the first frequency
                    ' is below 10. YMin becomes 10 only when that value is exactly 110; otherwise
                    ' both pass 0 to Plot.
                    Dim Frequency As Double = 0
                    Dim YMin As Double = 0
                    If DummyMatrix.Element(1, 1) < 10 Then Frequency = DummyMatrix.Element(DummyMatrix.NRows, 1)
                    If Frequency = 110 Then YMin = 10
                    Dim Plot1 As New Plot("Frequency (GHz)", "Magnitude (dB)", "Comparison of measured and modeled scattering parameters", False, Frequency, YMin)
                    Dim MagMatrix As New RealMatrix(DummyMatrix.NRows, 1, "")
                    Dim n As Integer
                    n = 2
                    ' Curves follow the mode: S11 for modes 0, 1 and 3; S22 for 0, 2 and 3; S21
                    ' for 3, 4 and 5; S12 for 3, 4 and 6. Each column pair n, n+1 is combined as
                    ' real plus j times imaginary and converted to dB. Model curves are added
                    ' first, then measured ones, all against the model's frequency column.
                    If Me.myPullDownSelection1 = 0 Or Me.myPullDownSelection1 = 1 Or Me.myPullDownSelection1 = 3 Then
                        MagMatrix = dB(DummyMatrix.Vector(n) + toComplex(0, 1) * DummyMatrix.Vector(n + 1))
                        Plot1.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Model S11", -1, -1, False, True)
                    End If
                    n = 8
                    If Me.myPullDownSelection1 = 0 Or Me.myPullDownSelection1 = 2 Or Me.myPullDownSelection1 = 3 Then
                        MagMatrix = dB(DummyMatrix.Vector(n) + toComplex(0, 1) * DummyMatrix.Vector(n + 1))
                        Plot1.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Model S22", -1, -1, False, True)
                    End If
                    n = 4
                    If Me.myPullDownSelection1 = 3 Or Me.myPullDownSelection1 = 4 Or Me.myPullDownSelection1 = 5 Then
                        MagMatrix = dB(DummyMatrix.Vector(n) + toComplex(0, 1) * DummyMatrix.Vector(n + 1))
                        Plot1.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Model S21", -1, -1, False, True)
                    End If
                    n = 6
                    If Me.myPullDownSelection1 = 3 Or Me.myPullDownSelection1 = 4 Or Me.myPullDownSelection1 = 6 Then
                        MagMatrix = dB(DummyMatrix.Vector(n) + toComplex(0, 1) * DummyMatrix.Vector(n + 1))
                        Plot1.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Model S12", -1, -1, False, True)
                    End If
                    n = 2
                    If Me.myPullDownSelection1 = 0 Or Me.myPullDownSelection1 = 1 Or Me.myPullDownSelection1 = 3 Then
                        ' Measured curves use the original input matrix, so they still show
                        ' measured values even in rows where the replace window already made the
                        ' model and measured data equal.
                        MagMatrix = dB(Me.myRealMatrix0.Vector(n) + toComplex(0, 1) * Me.myRealMatrix0.Vector(n + 1))
                        Plot1.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Measurement S11", -1, -1, False, True)
                    End If
                    n = 8
                    If Me.myPullDownSelection1 = 0 Or Me.myPullDownSelection1 = 2 Or Me.myPullDownSelection1 = 3 Then
                        MagMatrix = dB(Me.myRealMatrix0.Vector(n) + toComplex(0, 1) * Me.myRealMatrix0.Vector(n + 1))
                        Plot1.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Measurement S22", -1, -1, False, True)
                    End If
                    n = 4
                    If Me.myPullDownSelection1 = 3 Or Me.myPullDownSelection1 = 4 Or Me.myPullDownSelection1 = 5 Then
                        MagMatrix = dB(Me.myRealMatrix0.Vector(n) + toComplex(0, 1) * Me.myRealMatrix0.Vector(n + 1))
                        Plot1.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Measurement S21", -1, -1, False, True)
                    End If
                    n = 6
                    If Me.myPullDownSelection1 = 3 Or Me.myPullDownSelection1 = 4 Or Me.myPullDownSelection1 = 6 Then
                        MagMatrix = dB(Me.myRealMatrix0.Vector(n) + toComplex(0, 1) * Me.myRealMatrix0.Vector(n + 1))
                        Plot1.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Measurement S12", -1, -1, False, True)
                    End If
                    Plot1.Show()
                    ' The phase plot repeats the same mode-to-curve mapping, reusing MagMatrix to
                    ' hold phase in degrees.
                    Dim Plot2 As New Plot("Frequency (GHz)", "Phase (degrees)", "Comparison of measured and modeled scattering parameters", False, Frequency, YMin)
                    n = 2
                    If Me.myPullDownSelection1 = 0 Or Me.myPullDownSelection1 = 1 Or Me.myPullDownSelection1 = 3 Then
                        MagMatrix = Phase(DummyMatrix.Vector(n) + toComplex(0, 1) * DummyMatrix.Vector(n + 1))
                        Plot2.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Model S11", -1, -1, False, True)
                    End If
                    n = 8
                    If Me.myPullDownSelection1 = 0 Or Me.myPullDownSelection1 = 2 Or Me.myPullDownSelection1 = 3 Then
                        MagMatrix = Phase(DummyMatrix.Vector(n) + toComplex(0, 1) * DummyMatrix.Vector(n + 1))
                        Plot2.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Model S22", -1, -1, False, True)
                    End If
                    n = 4
                    If Me.myPullDownSelection1 = 3 Or Me.myPullDownSelection1 = 4 Or Me.myPullDownSelection1 = 5 Then
                        MagMatrix = Phase(DummyMatrix.Vector(n) + toComplex(0, 1) * DummyMatrix.Vector(n + 1))
                        Plot2.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Model S21", -1, -1, False, True)
                    End If
                    n = 6
                    If Me.myPullDownSelection1 = 3 Or Me.myPullDownSelection1 = 4 Or Me.myPullDownSelection1 = 6 Then
                        MagMatrix = Phase(DummyMatrix.Vector(n) + toComplex(0, 1) * DummyMatrix.Vector(n + 1))
                        Plot2.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Model S12", -1, -1, False, True)
                    End If
                    n = 2
                    If Me.myPullDownSelection1 = 0 Or Me.myPullDownSelection1 = 1 Or Me.myPullDownSelection1 = 3 Then
                        MagMatrix = Phase(Me.myRealMatrix0.Vector(n) + toComplex(0, 1) * Me.myRealMatrix0.Vector(n + 1))
                        Plot2.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Measurement S11", -1, -1, False, True)
                    End If
                    n = 8
                    If Me.myPullDownSelection1 = 0 Or Me.myPullDownSelection1 = 2 Or Me.myPullDownSelection1 = 3 Then
                        MagMatrix = Phase(Me.myRealMatrix0.Vector(n) + toComplex(0, 1) * Me.myRealMatrix0.Vector(n + 1))
                        Plot2.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Measurement S22", -1, -1, False, True)
                    End If
                    n = 4
                    If Me.myPullDownSelection1 = 3 Or Me.myPullDownSelection1 = 4 Or Me.myPullDownSelection1 = 5 Then
                        MagMatrix = Phase(Me.myRealMatrix0.Vector(n) + toComplex(0, 1) * Me.myRealMatrix0.Vector(n + 1))
                        Plot2.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Measurement S21", -1, -1, False, True)
                    End If
                    n = 6
                    If Me.myPullDownSelection1 = 3 Or Me.myPullDownSelection1 = 4 Or Me.myPullDownSelection1 = 6 Then
                        MagMatrix = Phase(Me.myRealMatrix0.Vector(n) + toComplex(0, 1) * Me.myRealMatrix0.Vector(n + 1))
                        Plot2.AddCurve(DummyMatrix.Vector(1), MagMatrix, "Measurement S12", -1, -1, False, True)
                    End If
                    Plot2.Show()
                End If
                ' Cleared only after a complete pass, so loading, the myX write-back, the name
                ' file and the plots all happen exactly once per successful first run.
                Me.myFirstTime = False

                'Create output array
                Dim MultipleOutput(Me.myMechanismNamesThatChange.Length + 1) As Object
                ' The output array has myForcedValuesCount + 2 entries. Index 0 is the fitted
                ' matrix with the replace window applied, 1 is the variable table, and each later
                ' entry is a 1x2 matrix holding one fitted value in column 2.
                MultipleOutput(0) = DummyMatrix
                MultipleOutput(1) = Variables
                For i = 0 To Me.myMechanismNamesThatChange.Length - 1
                    ' Entry i + 2 pairs with row i + 1 of Variables, so the outputs follow the
                    ' forced-mechanism order written to the names file.
                    MultipleOutput(i + 2) = New RealMatrix(1, 2, ".variables")
                    MultipleOutput(i + 2)(1, 2) = 1   'Initialize vector (shoudn't it automatically generate the right size?)
                    MultipleOutput(i + 2)(1, 2) = Variables.Element(i + 1, 2)
                Next

                Return MultipleOutput
            End If


        End Function


    End Class

End Module
