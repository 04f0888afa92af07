' Fits and applies the symmetric coupling terms of a multi-port error model, and describes a
' separate post-processor that calibrates a radiated source signal. For each frequency, FindBeta
' loads the raw and definition S-parameters of every coupling measurement into the shared mySraw
' and mySdut fields, then runs an alglib Levenberg-Marquardt fit whose callback, function2_fvec,
' reads those fields. CalculateResiduals then calibrates each measurement with the fitted solution
' and keeps its symmetric coupling terms, and CalibrateDUTs applies the solution to the DUTs,
' optionally perturbed by those residuals. When myPullDownSelection2 is positive,
' InitializeSdutDefinitionsFromConditions must fill mySdutStore before FindBeta runs. FindBeta
' also sets dof_factor, which CalibrateDUTs reads. The second class only returns fixed menu, file
' and description lists and keeps the selections it is given.
Imports System.IO
Imports Agilent.SA.Vsa
Imports Complex_Number_Class
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary


Partial Public Module PostProcessorModule

    Partial Public Class Post_InternalCouplingModel_MultiPort
        Implements ICloneable

        ''' <summary>
        ''' Returns an array whose slot 0 is the fitted solution and whose slot k is DUT k
        ''' calibrated with that solution. When ResidualYsMC is supplied, each DUT's coupling
        ''' entries are first shifted by scaled residuals, for a Monte Carlo run or a sensitivity
        ''' run.
        ''' </summary>
        Private Function CalibrateDUTs(ByRef mySolution As Complex_Number_Class.RealMatrix, _
                                       ByRef MechanismList1 As Complex_Number_Class.MechanismList, _
                                       ByRef MechValues() As Object, _
                                       Optional ByRef ResidualYsMC() As ComplexMatrix = Nothing) As Object()

            ' With no DUTs there is nothing to calibrate, so only the solution is returned, in the
            ' form ToArray produces.
            If myNumberDUTs <= 0 Then
                Return ToArray(mySolution)
            End If

            Dim MechValuesContents() As Object
            ' ReDim to myNumberDUTs gives myNumberDUTs + 1 slots: slot 0 for the solution and
            ' slots 1..myNumberDUTs for the DUTs.
            ReDim MechValuesContents(myNumberDUTs)
            MechValuesContents(0) = mySolution

            Dim myMechanismList As Complex_Number_Class.MechanismList
            ' A fresh mechanism list over the same frequencies carries the fitted solution as its
            ' PreSolution, so each DUT's Calibrate call below corrects with that solution.
            myMechanismList = New Complex_Number_Class.MechanismList(MechanismList1.FrequencyList, 1.0#, -0.01, False, "", 0, False, 0.0#, False, 0.0#, 0.0#, 0.0#, EPS_NUMBER_FREQ:=5, SIGN_TOL:=0.001)
            myMechanismList.PreSolution = mySolution

            ' ReDim without Preserve discards whatever mySdutStore held before, so any definitions
            ' loaded earlier are gone once this runs.
            ReDim mySdutStore(myNumberDUTs)

            For MechanismCounter As Integer = 1 To myNumberDUTs
                ' MechanismCounter is 1-based for the result array, while MechValues and
                ' myParameterValues are 0-based, hence the "- 1".
                Dim myRealMatrix As RealMatrix = DirectCast(MechValues(MechanismCounter - 1).getSParams(MechanismList1), RealMatrix)
                myRealMatrix.Calibrate(myMechanismList, True)

                If Not IsNothing(ResidualYsMC) Then
                    ' One residual set per coupling measurement; each can add its own shift to the
                    ' same DUT.
                    For ConditionCounter As Integer = 0 To myNumberSParamCouplingMeasurements - 1

                        Dim MonteCarloScale As Double = 1.0#
                        If MechanismList1.IsMonteCarloSimulation Then
                            If MechanismList1.Pointer = 0 Then
                                MsgBox("CustomFormControls:Post_InternalCouplingModel:CalibrateDUTs - Did not expect MechanismList1.Pointer = 0.")
                            End If

                            ' In a Monte Carlo run, only the condition picked by the pointer is
                            ' applied. For example, with 3 measurements and Pointer = 5, (5 - 1)
                            ' Mod 3 = 1, so only ConditionCounter 1 is used and the rest are
                            ' skipped.
                            If MechanismList1.IsMonteCarloSimulation() AndAlso ((MechanismList1.Pointer - 1) Mod myNumberSParamCouplingMeasurements) <> ConditionCounter Then
                                Continue For
                            End If
                            MonteCarloScale = 1.0#
                        Else
                            ' Outside Monte Carlo, every condition is applied, each scaled by
                            ' Sqrt(1/(N - 1)). With N = 3 measurements that is Sqrt(0.5) ≈ 0.707.
                            MonteCarloScale = Sqrt(1.0# / (myNumberSParamCouplingMeasurements - 1))
                        End If


                        For FrequencyCounter As Integer = 1 To myMechanismList.FrequencyList.NRows
                            Select Case myRealMatrix.DataType
                                Case ".s1p"
                                    Dim Scouplingresid() As Double
                                    ' A .s1p matrix holds real columns 2..NCols, and column KK
                                    ' takes the real part of residual column KK - 1. With NCols =
                                    ' 3, columns 2 and 3 use residual columns 1 and 2.
                                    ReDim Scouplingresid(myRealMatrix.NCols - 2)
                                    For KK As Integer = 2 To myRealMatrix.NCols
                                        Scouplingresid(KK - 2) = ResidualYsMC(ConditionCounter).Element(FrequencyCounter, KK - 1).Re
                                    Next
                                    For KK As Integer = 2 To myRealMatrix.NCols
                                        myRealMatrix.Element(FrequencyCounter, KK) = myRealMatrix.Element(FrequencyCounter, KK) + MonteCarloScale * myParameterValues(MechanismCounter - 1) * Sqrt(dof_factor) * Scouplingresid(KK - 2)
                                    Next

                                Case ".s2p", ".s3p", ".s4p"

                                    Dim S As ComplexMatrix
                                    S = myRealMatrix.SMatrix(FrequencyCounter)

                                    ' Each coupling term is added at both (P1,P2) and (P2,P1),
                                    ' keeping the shift symmetric like the fitted model.
                                    For KK As Integer = 0 To NSParCouplingTerms - 1
                                        S.Element(SParamsP1(KK), SParamsP2(KK)) = S.Element(SParamsP1(KK), SParamsP2(KK)) + MonteCarloScale * myParameterValues(MechanismCounter - 1) * Sqrt(dof_factor) * ResidualYsMC(ConditionCounter).Element(FrequencyCounter, KK + 1)
                                        S.Element(SParamsP2(KK), SParamsP1(KK)) = S.Element(SParamsP2(KK), SParamsP1(KK)) + MonteCarloScale * myParameterValues(MechanismCounter - 1) * Sqrt(dof_factor) * ResidualYsMC(ConditionCounter).Element(FrequencyCounter, KK + 1)
                                    Next

                                    myRealMatrix.SMatrix(FrequencyCounter) = S

                                Case ".w2p", ".w3p", ".w4p"
                                    ' Wave files are processed in blocks of 4*NPorts columns per
                                    ' step, starting at column 2.
                                    Dim NCols As Integer = 4 * NPorts
                                    For KK As Integer = 2 To myRealMatrix.NCols Step NCols

                                        Dim S As ComplexMatrix
                                        S = New ComplexMatrix(NPorts, NPorts)

                                        For KKK As Integer = 0 To NSParCouplingTerms - 1
                                            S.Element(SParamsP1(KKK), SParamsP2(KKK)) = S.Element(SParamsP1(KKK), SParamsP2(KKK)) + MonteCarloScale * myParameterValues(MechanismCounter - 1) * Sqrt(dof_factor) * ResidualYsMC(ConditionCounter).Element(FrequencyCounter, KKK + 1)
                                            S.Element(SParamsP2(KKK), SParamsP1(KKK)) = S.Element(SParamsP2(KKK), SParamsP1(KKK)) + MonteCarloScale * myParameterValues(MechanismCounter - 1) * Sqrt(dof_factor) * ResidualYsMC(ConditionCounter).Element(FrequencyCounter, KKK + 1)
                                        Next


                                        Dim b As ComplexMatrix
                                        Dim a As ComplexMatrix
                                        b = New ComplexMatrix(NPorts, 1)
                                        a = New ComplexMatrix(NPorts, 1)
                                        For index As Integer = 1 To NPorts
                                            ' Port index reads its complex wave from columns
                                            ' (KK-1)+2*index and the next one. For NPorts = 2 and
                                            ' KK = 2, that is columns 3-4 and 5-6.
                                            b.Element(index, 1) = toComplex(myRealMatrix.Element(FrequencyCounter, (KK - 1) + 2 * index), myRealMatrix.Element(FrequencyCounter, (KK - 1) + 2 * index + 1))
                                        Next
                                        ' S was built from zero plus the residual terms only, so a
                                        ' is the change in waves, and it is added onto the same
                                        ' columns below.
                                        a = S * b
                                        For index As Integer = 1 To NPorts
                                            myRealMatrix.Element(FrequencyCounter, (KK - 1) + 2 * index) = myRealMatrix.Element(FrequencyCounter, (KK - 1) + 2 * index) + a.Element(index, 1).Re
                                            myRealMatrix.Element(FrequencyCounter, (KK - 1) + 2 * index + 1) = myRealMatrix.Element(FrequencyCounter, (KK - 1) + 2 * index + 1) + a.Element(index, 1).Im
                                        Next

                                    Next
                            End Select
                        Next
                    Next
                End If

                ' Slot MechanismCounter holds the result for MechValues(MechanismCounter - 1).
                MechValuesContents(MechanismCounter) = New RealMatrix
                MechValuesContents(MechanismCounter).fill(myRealMatrix)


            Next
            Return MechValuesContents

        End Function


        ''' <summary>
        ''' Loads one definition S-parameter matrix per coupling measurement from its conditions
        ''' into mySdutStore. On a missing condition, name list or definition matrix it sets
        ''' FatalError, writes ErrorReport on MechanismList1 and returns False.
        ''' </summary>
        Private Function InitializeSdutDefinitionsFromConditions(ByRef MechanismList1 As Complex_Number_Class.MechanismList, ByRef MultipleModelInput() As Object) As Boolean
            ' A selection of zero or less uses only the raw reflections (see
            ' SdutDefinitionsFromConditions), so nothing needs loading.
            If myPullDownSelection2 <= 0 Then
                Return True
            End If

            ' One slot per coupling measurement, indexed like mySraw and mySdut in FindBeta.
            ReDim mySdutStore(myNumberSParamCouplingMeasurements - 1)

            For IndexOfMeasurement As Integer = 0 To myNumberSParamCouplingMeasurements - 1
                Dim myConditionSupport As ConditionSupport
                ' MultipleModelInput must have at least myNumberSParamCouplingMeasurements entries
                ' in the same order as the measurements.
                myConditionSupport = DirectCast(MultipleModelInput(IndexOfMeasurement).getConditionSupport, ConditionSupport)
                If IsNothing(myConditionSupport) Then
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "Could not find condition on measurement " & IndexOfMeasurement.ToString
                    Return False
                End If

                Dim mySelections As String()
                mySelections = myConditionSupport.getNameList

                If IsNothing(mySelections) Then
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "Could not find condition name on measurement " & IndexOfMeasurement.ToString
                    Return False
                End If

                For SelectionIndex As Integer = 0 To mySelections.Count - 1
                    ' Only the "Definition" name is acted on; other names are ignored. A
                    ' measurement without it leaves its slot Nothing, and the method still returns
                    ' True.
                    Select Case mySelections(SelectionIndex)
                        Case Is = "Definition"
                            ' The condition's default indexer, keyed by name, must be true before
                            ' its S-parameters are fetched; otherwise loading stops with an error.
                            If myConditionSupport(mySelections(SelectionIndex)) Then
                                mySdutStore(IndexOfMeasurement) = myConditionSupport.getSParams("Definition", MechanismList1)
                            Else
                                MechanismList1.FatalError = True
                                MechanismList1.ErrorReport = "Could not find condition real matrix " & IndexOfMeasurement.ToString
                                Return False
                            End If
                    End Select
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' Builds the NPorts×NPorts DUT definition for one measurement at one frequency. It
        ''' combines the raw measurement and the stored definition as myPullDownSelection2 directs,
        ''' and the result is the target the fit in function2_fvec compares against.
        ''' </summary>
        Private Function SdutDefinitionsFromConditions(ByRef SRaw As ComplexMatrix, _
                                    ByVal nMultipleModelInput As Integer, _
                                    ByVal nfreq As Integer) As ComplexMatrix

            Dim myDUTRefl As ComplexMatrix
            myDUTRefl = New ComplexMatrix(NPorts, NPorts)

            Select Case myPullDownSelection2
                ' Only the diagonal reflections are copied from the raw data; off-diagonal entries
                ' are left as the constructor made them.
                Case Is <= 0
                    For I As Integer = 1 To NPorts
                        myDUTRefl.Element(I, I) = SRaw.Element(I, I)
                    Next
                ' Reflections come from the raw data and coupling entries from the stored
                ' definition. This needs mySdutStore filled by
                ' InitializeSdutDefinitionsFromConditions.
                Case Is = 1

                    Dim myMeasuredDUTRefl As ComplexMatrix
                    myMeasuredDUTRefl = mySdutStore(nMultipleModelInput).SMatrix(nfreq)

                    For rr As Integer = 1 To NPorts
                        For cc As Integer = 1 To NPorts
                            If rr = cc Then
                                myDUTRefl.Element(rr, cc) = SRaw.Element(rr, cc)
                            Else
                                myDUTRefl.Element(rr, cc) = myMeasuredDUTRefl.Element(rr, cc)
                            End If
                        Next
                    Next

                ' The whole stored definition is used, reflections included.
                Case Is = 2
                    myDUTRefl.Fill(mySdutStore(nMultipleModelInput).SMatrix(nfreq))
                ' Any other selection warns the user and returns the matrix unfilled.
                Case Else
                    ErrorMsg("Unknown DUT definition selection.")

            End Select


            Return myDUTRefl
        End Function

        ' Tells the user of a setting the calculation cannot use, as the other post-processors do.
        Private Sub ErrorMsg(ByVal Message As String)
            MsgBox(Message, MsgBoxStyle.Exclamation, "Microwave Uncertainty Framework Post Processor")
        End Sub

        ''' <summary>
        ''' Fits, frequency by frequency, the symmetric coupling terms of the calibration error
        ''' model and writes them into mySolution. The fit minimises the mismatch that
        ''' function2_fvec computes between corrected raw measurements and their definitions.
        ''' </summary>
        Private Sub FindBeta(ByRef MechanismList1 As Complex_Number_Class.MechanismList, ByRef mySolution As Complex_Number_Class.RealMatrix, ByRef mySPmeas() As Complex_Number_Class.RealMatrix, _
                             Optional ByRef ResidualYs() As Complex_Number_Class.ComplexMatrix = Nothing)

            ' Column 1 of the solution holds the frequencies; each complex element (r,c) of the
            ' 2NPorts-square error model sits in columns (r-1)*4*NPorts + 2c (real) and the next
            ' (imaginary).
            mySolution.Vector(1) = MechanismList1.FrequencyList

            For CalibrationFrequencyLoop As Integer = 1 To MechanismList1.FrequencyList.NRows


                For iP As Integer = 1 To NPorts
                    ' These set the through terms (iP, iP+NPorts) and (iP+NPorts, iP) to 1. For
                    ' NPorts = 2 and iP = 1, they land in column 6 (element 1,3) and column 18
                    ' (element 3,1).
                    mySolution.Element(CalibrationFrequencyLoop, (((iP - 1) * 4 * NPorts) + 2 * (iP + NPorts))) = 1.0#
                    mySolution.Element(CalibrationFrequencyLoop, (((iP + NPorts - 1) * 4 * NPorts) + 2 * (iP))) = 1.0#
                Next

            Next

            ' mySraw and mySdut are fields because alglib calls function2_fvec with only Beta, so
            ' the callback reads the current frequency's data from them.
            ReDim mySraw(myNumberSParamCouplingMeasurements - 1)
            ReDim mySdut(myNumberSParamCouplingMeasurements - 1)


            For cc As Integer = 0 To myNumberSParamCouplingMeasurements - 1
                mySraw(cc) = New ComplexMatrix(NPorts, NPorts)
                mySdut(cc) = New ComplexMatrix(NPorts, NPorts)
            Next

            Dim nBeta As Integer
            ' Each coupling term is complex, so it takes two real unknowns, real and imaginary.
            nBeta = NCalibrationCouplingTerms * 2
            Dim Beta() As Double
            ReDim Beta(nBeta - 1)
            Dim lengthDeltaS As Integer
            ' Each measurement contributes a real and an imaginary residual per coupling term.
            lengthDeltaS = myNumberSParamCouplingMeasurements * NSParCouplingTerms * 2

            ' myStoppingConditions is read in the order x-step, function change, gradient,
            ' iteration limit, which is the order minlmsetcond takes them.
            Dim epsilonx As Double = myStoppingConditions(0)
            Dim epsilonf As Double = myStoppingConditions(1)
            Dim epsilong As Double = myStoppingConditions(2)
            Dim maxits As Integer = myStoppingConditions(3)


            Dim state As New alglib.minlmstate
            Dim rep As New alglib.minlmreport

            ' Ratio of residual count to residual count minus unknowns. For example, with 3
            ' measurements, 1 coupling term and nBeta = 2, it is 6 / (6 - 2) = 1.5; the residual
            ' shifts here and in CalibrateDUTs are scaled by its square root.
            dof_factor = ((2 * myNumberSParamCouplingMeasurements * NSParCouplingTerms) / (2 * myNumberSParamCouplingMeasurements * NSParCouplingTerms - nBeta))

            For FrequencyLoop As Integer = 1 To MechanismList1.FrequencyList.NRows

                For conditioncounter As Integer = 0 To myNumberSParamCouplingMeasurements - 1

                    ' Both matrices are refilled in place for this frequency before the fit reads
                    ' them.
                    mySraw(conditioncounter).Fill(mySPmeas(conditioncounter).SMatrix(FrequencyLoop))
                    ' The definition is built from the raw matrix just filled, so these two steps
                    ' must stay in this order.
                    mySdut(conditioncounter).Fill(SdutDefinitionsFromConditions(mySraw(conditioncounter), conditioncounter, FrequencyLoop))

                    For KK As Integer = 0 To NSParCouplingTerms - 1
                        ' The residual shift is skipped while the mechanism list is initialising
                        ' or when no residuals are passed.
                        If (Not MechanismList1.InitializeFlag) AndAlso Not IsNothing(ResidualYs) Then
                            mySdut(conditioncounter).Element(SParamsP1(KK), SParamsP2(KK)) = mySdut(conditioncounter).Element(SParamsP1(KK), SParamsP2(KK)) + myParameterValues(conditioncounter) * Sqrt(dof_factor) * ResidualYs(conditioncounter).Element(FrequencyLoop, KK + 1)
                            mySdut(conditioncounter).Element(SParamsP2(KK), SParamsP1(KK)) = mySdut(conditioncounter).Element(SParamsP2(KK), SParamsP1(KK)) + myParameterValues(conditioncounter) * Sqrt(dof_factor) * ResidualYs(conditioncounter).Element(FrequencyLoop, KK + 1)
                        End If

                    Next


                Next

                ' The "v" variant minimises the sum of squares of the DeltaS vector. It uses
                ' numerical derivatives with step 0.001, so only the value callback is needed.
                alglib.minlmcreatev(nBeta, lengthDeltaS, Beta, 0.001, state)
                alglib.minlmsetcond(state, epsilonx, epsilonf, epsilong, maxits)
                alglib.minlmoptimize(state, AddressOf function2_fvec, Nothing, Nothing)

                ' Beta is not reset between frequencies, so each fit starts from the previous
                ' frequency's result. The first starts from zero, the default for a new Double
                ' array.
                alglib.minlmresults(state, Beta, rep)

                For ProbeLoop As Integer = 0 To NCalibrationCouplingTerms - 1


                    ' The same complex term goes into both (P1,P2) and (P2,P1). For NPorts = 2 and
                    ' P1 = 1, P2 = 2, that is columns 4-5 and 10-11.
                    mySolution.Element(FrequencyLoop, (CalibrationP1(ProbeLoop) - 1) * (2 * NPorts) * 2 + (CalibrationP2(ProbeLoop)) * 2) = Beta(2 * ProbeLoop)
                    mySolution.Element(FrequencyLoop, (CalibrationP1(ProbeLoop) - 1) * (2 * NPorts) * 2 + (CalibrationP2(ProbeLoop)) * 2 + 1) = Beta(2 * ProbeLoop + 1)
                    mySolution.Element(FrequencyLoop, (CalibrationP2(ProbeLoop) - 1) * (2 * NPorts) * 2 + (CalibrationP1(ProbeLoop)) * 2) = Beta(2 * ProbeLoop)
                    mySolution.Element(FrequencyLoop, (CalibrationP2(ProbeLoop) - 1) * (2 * NPorts) * 2 + (CalibrationP1(ProbeLoop)) * 2 + 1) = Beta(2 * ProbeLoop + 1)

                Next
            Next
        End Sub

        ''' <summary>
        ''' Calibrates each coupling measurement with the fitted solution and stores, per frequency,
        ''' the average of each coupling term and its mirror. It fills ResidualYs, which the caller
        ''' must already have sized to one entry per measurement.
        ''' </summary>
        Private Sub CalculateResiduals(ByRef MechanismList1 As Complex_Number_Class.MechanismList, ByRef mySolution As Complex_Number_Class.RealMatrix, _
                                       ByRef mySPmeas() As Complex_Number_Class.RealMatrix, _
                                       ByRef ResidualYs() As Complex_Number_Class.ComplexMatrix)

            Dim myMechanismList As Complex_Number_Class.MechanismList
            myMechanismList = New Complex_Number_Class.MechanismList(MechanismList1.FrequencyList, 1.0#, 0.0#, False, "", 0, False, 0.0#, False, 0.0#, 0.0#, 0.0#, EPS_NUMBER_FREQ:=5, SIGN_TOL:=0.001)
            myMechanismList.PreSolution = mySolution

            Dim SOLmat As RealMatrix

            ' Sized as an NPorts-port S-parameter file: one frequency column plus a real and
            ' imaginary column for each of the NPorts² entries.
            SOLmat = New RealMatrix(MechanismList1.FrequencyList.NRows, 2 * NPorts * NPorts + 1, ".s" & NPorts.ToString & "p")

            For ConditionCounter As Integer = 0 To myNumberSParamCouplingMeasurements - 1
                SOLmat.Fill(mySPmeas(ConditionCounter))
                ' SOLmat is reused and refilled for each measurement, so each calibration starts
                ' from that measurement's raw data.
                SOLmat.Calibrate(myMechanismList, True)

                ' One row per solution frequency and one column per coupling term; the columns are
                ' 1-based, so term KK goes to column KK + 1.
                ResidualYs(ConditionCounter) = New ComplexMatrix(mySolution.NRows, NSParCouplingTerms)

                For FrequencyCounter As Integer = 1 To MechanismList1.FrequencyList.NRows
                    For KK As Integer = 0 To NSParCouplingTerms - 1
                        Dim S As ComplexMatrix
                        S = SOLmat.SMatrix(FrequencyCounter)
                        ' Averaging (P1,P2) with (P2,P1) gives one symmetric value per term,
                        ' matching how the fit and CalibrateDUTs apply terms to both positions.
                        ResidualYs(ConditionCounter).Element(FrequencyCounter, KK + 1) = 0.5 * (S.Element(SParamsP1(KK), SParamsP2(KK)) + S.Element(SParamsP2(KK), SParamsP1(KK)))
                    Next
                Next


            Next

        End Sub

        ''' <summary>
        ''' Levenberg-Marquardt callback: turns the trial Beta into an error model and fills DeltaS
        ''' with the symmetrised coupling mismatch of every measurement at the current frequency.
        ''' The error model is 2NPorts square, and the raw and definition matrices are NPorts
        ''' square.
        ''' </summary>
        Public Sub function2_fvec(ByVal Beta() As Double, ByVal DeltaS() As Double, ByVal obj As Object)

            Dim myerrorArow As ComplexMatrix
            myerrorArow = New ComplexMatrix(2 * NPorts, 2 * NPorts)

            For ProbeLoop As Integer = 0 To NCalibrationCouplingTerms - 1

                ' Only the calibration coupling positions are set, symmetrically; every other
                ' entry is left as the constructor made it.
                myerrorArow.Element(CalibrationP1(ProbeLoop), CalibrationP2(ProbeLoop)) = toComplex(Beta(2 * ProbeLoop), Beta(2 * ProbeLoop + 1))
                myerrorArow.Element(CalibrationP2(ProbeLoop), CalibrationP1(ProbeLoop)) = toComplex(Beta(2 * ProbeLoop), Beta(2 * ProbeLoop + 1))

            Next

            Dim ArowArow As ComplexMatrix
            Dim AcolA As ComplexMatrix
            Dim AcolAcol As ComplexMatrix
            Dim AColArow As ComplexMatrix

            'find the error models
            ArowArow = New ComplexMatrix(NPorts, NPorts)
            AColArow = New ComplexMatrix(NPorts, NPorts)
            AcolA = New ComplexMatrix(NPorts, NPorts)
            AcolAcol = New ComplexMatrix(NPorts, NPorts)

            ' GetCouplingTerms fills the four NPorts-square matrices used in the correction below
            ' from the trial error model.
            Call RealMatrix.GetCouplingTerms(myerrorArow, ArowArow, AcolA, AColArow, AcolAcol)


            Dim tempMat4 As ComplexMatrix
            tempMat4 = New ComplexMatrix(NPorts, NPorts)

            Dim tempMat5 As ComplexMatrix
            tempMat5 = New ComplexMatrix(NPorts, NPorts)



            For i As Integer = 0 To myNumberSParamCouplingMeasurements - 1

                ' Raw data minus the ArowArow block is raised to -1 with the ComplexMatrix
                ' operator, then combined with the other blocks. Subtracting the definition gives
                ' the mismatch the fit drives toward zero.
                tempMat5 = (mySraw(i) - ArowArow) ^ (-1)
                tempMat4 = ((AColArow * tempMat5 * AcolA) + AcolAcol) ^ (-1) - mySdut(i)

                For KK As Integer = 0 To NSParCouplingTerms - 1
                    ' The real and imaginary parts of each averaged term go to adjacent slots.
                    ' With one coupling term, measurement 2 writes DeltaS(4) and DeltaS(5),
                    ' matching lengthDeltaS from FindBeta.
                    DeltaS(i * NSParCouplingTerms * 2 + KK * 2) = (tempMat4.Element(SParamsP1(KK), SParamsP2(KK)).Re + tempMat4.Element(SParamsP2(KK), SParamsP1(KK)).Re) / 2
                    DeltaS(i * NSParCouplingTerms * 2 + KK * 2 + 1) = (tempMat4.Element(SParamsP1(KK), SParamsP2(KK)).Im + tempMat4.Element(SParamsP2(KK), SParamsP1(KK)).Im) / 2
                Next
            Next

        End Sub

    End Class


    <Serializable()> _
    Partial Public Class Post_ReceiverCalibratesRadiatingSource
        Implements ICloneable

        ''' <summary>
        ''' Selections stay -1 until setPullDownSelections supplies them.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' The round trip through binary serialization returns a deep copy of this instance, which
        ''' is why the class is marked Serializable.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim ms As New MemoryStream()
            Dim bf As New BinaryFormatter()
            bf.Serialize(ms, Me)
            ms.Seek(0, SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        ''' <summary>
        ''' This processor takes its measurements one at a time.
        ''' </summary>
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

        ''' <summary>
        ''' One flag per pull-down menu; none of the three asks for a reset when its selection
        ''' changes.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Dim myTF() As Boolean = {False, False, False}
                Return myTF
            End Get
        End Property

        Public ReadOnly Property getNameList() As String()
            Get

                ' Eight inputs in a fixed order; the accepted file types are listed in each label.
                Dim myLoad() As String = {"Scattering parameters of the adapter between coupler and antenna (.s2p,.meas)", _
                "Scattering parameters of the adapter between coupler and receiver (.s2p,.meas)", _
                "Scattering parameters of the coupler (.s3p,.meas)", _
                "Scattering parameters of the antenna (.s2p,.meas)", _
                "Complex spectrum measured by the receiver (.complex,.meas)", _
                "Reflection coefficient of the receiver (.s1p,.s2p,.meas)", _
                "Receiver impulse response (.complex,.meas)", "Reflection coefficient of source/upconverter for optional output refl. coef. calc. (.s1p,.s2p,.meas)"}

                Return myLoad
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get

                Dim mySel() As String = {".complex", ".meas", ".s1p", ".s2p", ".s3p", ".model", ".model_archive", ".cascade", ".cascade_archive"}
                Return mySel
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 4
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' Chooses between the source signal and one of three ways of reading the source
                ' reflection coefficient.
                Dim myList() As String = {"Calculate source signal (.complex)", _
                                          "Calculate Gsource from source gamma in S11 (.s2p)", "Calculate Gsource from source gamma in S22 (.s2p)", _
                                          "Calculate Gsource from source gamma in .s1p file"}
                Return myList
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim myList() As String = {"Receiver gamma in S11 (.s2p)", "Receiver gamma in S22 (.s2p)", _
                                          "Receiver gamma in .s1p file"}
                Return myList
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                ' The six orderings cover every way to place source, antenna and scope on the
                ' coupler's three ports.
                Dim myList() As String = {"Coupler: Source on P1, antenna on P2, scope on P3", "Coupler: Source on P1, antenna on P3, scope on P2", _
                                          "Coupler: Source on P2, antenna on P1, scope on P3", _
                                          "Coupler: Source on P2, antenna on P3, scope on P1", "Coupler: Source on P3, antenna on P1, scope on P2", _
                                          "Coupler: Source on P3, antenna on P2, scope on P1"}
                Return myList
            End Get
        End Property

        ''' <summary>
        ''' The value must hold at least three entries; index 0, 1 and 2 go to the first, second and
        ''' third pull-down.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim myDescription() As String = {"This post processor calculates the signal generated by a source and radiated " & _
                                                 "by an antenna from the measured response of the receiver measured through the coupled " & _
                                                 "arm of a coupler.", _
                                                 "All of the inputs and outputs are complex frequency-domain spectra. " & _
                                                 "The default frequency list is determined from the complex spectrum measured by the receiver.", _
                                                 Nothing, Nothing, Nothing, _
                                                 "This post processor also supports connectorized outputs. In this case, " & _
                                                 "you should use the left-most pull-down menu to calculate the reflection coefficient at the connectorized " & _
                                                 "output port for use in later mismatch corrections."}
                ' Index 3 starts as Nothing in the initialiser above and is replaced here with an
                ' authorship line.
                myDescription(3) = "Written by Jordan Fenwick."
                Return myDescription
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get

                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim myTitle As String = "Calibrate signal from radiating source with calibrated receiver"

                Return myTitle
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

        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' The two outputs match the signal and the optional connectorized-output
                ' reflection coefficient that the description mentions.
                Return {"\Signal", "\ReflectionCoefficient"}
            End Get
        End Property

    End Class

End Module
