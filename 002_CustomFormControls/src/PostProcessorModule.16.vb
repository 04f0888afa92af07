' Fits a second-tier coupling correction to a set of corrected two-port measurements of coupling
' standards and returns it as a 33-column .s4p matrix with one row per frequency. getRealMatrix
' loads each standard's 2x2 S-matrix into mySraw and sets target matrices in mySdut. For each
' frequency it then runs an AlgLib Levenberg-Marquardt solve whose residual function,
' function2_fvec, reads the shared mySraw, mySdut, mySE11/21/12/22 fields and
' myNumberCouplingMeasurements. An initializing call also refits once per standard with that
' standard's target shifted and keeps the beta shifts for PCA; later calls add those components,
' weighted by myParameterValues, to the nominal betas. The second, serializable class carries the
' user-facing settings, pull-down lists, file extensions and output names, and clones itself
' through a binary serialization round trip.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Imports DifferenceEvaluation
Imports System.Math
Imports Complex_Number_Class
Imports System.Windows.Forms
Imports AlgLib

Partial Public Module PostProcessorModule

    Partial Public Class Post_InternalCouplingModel_N_P
        Implements ICloneable

        'Consider correlated errors due to, for instance, nonlinearity, by adjusting the amount of variation that calibration kits
        'can make from day to day.



        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim myRealMatrix1 As RealMatrix

            ' Column 1 takes the frequency vector and the remaining 32 columns hold the fixed ones
            ' and fitted values written below; entries never written keep whatever the RealMatrix
            ' constructor gives them.
            myRealMatrix1 = New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
            myRealMatrix1.Vector(1) = MechanismList1.FrequencyList
            Dim iRow As Integer
            ' Columns 6, 16, 18 and 28 are set to 1 on every row whatever the fit gives, so they
            ' are fixed entries of the returned matrix.
            For iRow = 1 To MechanismList1.FrequencyList.NRows
                myRealMatrix1.Element(iRow, 6) = 1
                myRealMatrix1.Element(iRow, 18) = 1
                myRealMatrix1.Element(iRow, 16) = 1
                myRealMatrix1.Element(iRow, 28) = 1
            Next

            ' At least four standards are required; with fewer, the error is flagged and the
            ' matrix is returned holding only the frequencies and the fixed ones.
            myNumberCouplingMeasurements = MultipleModelInput.Length
            If myNumberCouplingMeasurements < 4 Then
                MechanismList1.ErrorReport = ("Not enough corrected coupling matrices!")
                MechanismList1.FatalError = True
                getRealMatrix = ToArray(myRealMatrix1)
                Exit Function
            End If

            Dim number_Standards As Integer
            number_Standards = myNumberCouplingMeasurements
            Dim DOF As Integer
            DOF = 2 * number_Standards 'number complex S-parameter measurements
            Dim numParams As Integer

            'the degrees of freedom depend on the user's selection to assume that all standards have the same coupling
            'coefficients or to estimate the coupling coefficients as functions of the number of coupling attenuators
            Select Case myPullDownSelection3
                Case 0, -1
                    ' With one mechanism per standard, 4 standards give DOF 8, which the check
                    ' below rejects, so at least 5 are needed; 5 standards give DOF 10.
                    DOF = 2 * number_Standards 'number complex S-parameters each possibly different
                Case Else
                    ' Any other selection n sets DOF to 2*(n+3); getPullDownList3 labels index n
                    ' as n+3 mechanisms, so index 1 gives DOF 8, which fails the check below, and
                    ' index 2 gives DOF 10.
                    DOF = 2 * (myPullDownSelection3 + 3) '2 * number of independent error mechanisms
            End Select

            ' numParams stays 8 even in the modes below that fit only six betas.
            numParams = 8

            If DOF <= numParams Then
                MechanismList1.ErrorReport = ("Not enough degrees of Freedom to estimate an uncertainty!")
                MechanismList1.FatalError = True
                getRealMatrix = ToArray(myRealMatrix1)
                Exit Function
            End If

            Dim NumUncertainty As Double

            ' Scale for the perturbations used while initializing: sqrt(DOF/(DOF-numParams)).
            ' Example: 5 standards, one mechanism each, gives sqrt(10/2) ≈ 2.236; with selection2
            ' = 0 it is then multiplied by sqrt(6), giving about 5.477.
            NumUncertainty = Sqrt(DOF / (DOF - numParams))
            Select Case myPullDownSelection2
                Case 0, -1, 1
                    'we're adjusting the leakage and mismatch parameters, which have smaller effects on the first tier
                    'so use a factor to reflect this that gets larger with the number of standards
                    NumUncertainty = NumUncertainty * Sqrt(number_Standards + 1)
                ' Selections 4 and 5 scale by sqrt(N) instead, while selections 2 and 3 leave the
                ' factor unscaled.
                Case 4, 5
                    NumUncertainty = NumUncertainty * Sqrt(number_Standards + 0)
            End Select

            ' One raw and one target 2x2 matrix per standard; these fields are shared with
            ' function2_fvec, which reads them on every solver evaluation, so they must be filled
            ' before each solve.
            ReDim mySraw(myNumberCouplingMeasurements - 1), mySdut(myNumberCouplingMeasurements - 1)
            Dim i As Integer
            For i = 0 To myNumberCouplingMeasurements - 1
                mySraw(i) = New ComplexMatrix(2, 2)
                mySdut(i) = New ComplexMatrix(2, 2)
            Next i

            Dim myRealMatrix2() As RealMatrix
            ReDim myRealMatrix2(myNumberCouplingMeasurements - 1)
            For i = 0 To myNumberCouplingMeasurements - 1
                ' Each input is called late-bound through Object and must expose getSParams,
                ' giving one RealMatrix of S-parameters per standard.
                myRealMatrix2(i) = MultipleModelInput(i).getSParams(MechanismList1)
            Next

            ' Diagonals of mySE12 and mySE21 are fixed at 1 here; function2_fvec only overwrites
            ' off-diagonal entries, so this must happen before the first solve.
            mySE12.Element(1, 1) = toComplex(1, 0)
            mySE12.Element(2, 2) = toComplex(1, 0)
            mySE21.Element(1, 1) = toComplex(1, 0)
            mySE21.Element(2, 2) = toComplex(1, 0)

            Dim numBetas As Integer
            numBetas = 8
            ' Selections 1, 3 and 5 fit two fewer betas; in those modes function2_fvec reuses
            ' Beta(2), Beta(3) for mySE12.
            If myPullDownSelection2 = 1 Or myPullDownSelection2 = 3 Or myPullDownSelection2 = 5 Then
                numBetas = numBetas - 2
            End If

            ' Betas starts at zero and is not reset, so each solve starts from the result of the
            ' previous solve.
            Dim Betas(numBetas - 1) As Double
            If MechanismList1.InitializeFlag Then
                ' Allocated only on an initializing call: columns 2 to numBetas+1 of each row hold
                ' the betas for that frequency, and ResidualBetas has one such matrix per
                ' standard.
                NominalBetas = New RealMatrix(myRealMatrix1.NRows, numBetas + 1, "")
                ReDim ResidualBetas(myNumberCouplingMeasurements - 1)
                For i = 0 To myNumberCouplingMeasurements - 1
                    ResidualBetas(i) = New RealMatrix(myRealMatrix1.NRows, numBetas + 1, "")
                Next i
            End If

            Dim numberResiduals As Integer
            numberResiduals = myNumberCouplingMeasurements * 2
            Dim StoppingConditions0, StoppingConditions1, StoppingConditions2 As Double, StoppingConditions3 As Integer
            StoppingConditions0 = myStoppingConditions(0)
            StoppingConditions1 = myStoppingConditions(1)
            StoppingConditions2 = myStoppingConditions(2)
            ' The fourth stopping value is converted to Integer because minlmsetcond takes its
            ' last argument as an integer.
            StoppingConditions3 = CType(myStoppingConditions(3), Integer)

            Dim state As New alglib.minlmstate
            Dim rep As New alglib.minlmreport

            Dim MaxStandards As Integer = 0, k As Integer
            'if initializing, calculate the residual impact of adding one error mechanism per standard, and calculate projection vector
            If MechanismList1.InitializeFlag Then MaxStandards = myNumberCouplingMeasurements

            For iRow = 1 To MechanismList1.FrequencyList.NRows
                ' Declared inside the frequency loop, so both arrays are zeroed for each row;
                ' DeltaS receives the nominal residuals at k = 0 and the k > 0 passes read them,
                ' which is why k = 0 must run first.
                Dim DeltaS(2 * myNumberCouplingMeasurements - 1) As Double, DeltaS2(2 * myNumberCouplingMeasurements - 1) As Double
                Dim j As Integer
                For j = 0 To myNumberCouplingMeasurements - 1
                    mySraw(j).Fill(myRealMatrix2(j).SMatrix(iRow))
                Next j
                ' k = 0 is the nominal fit; k = 1..N refit with the target of standard k-1
                ' shifted.
                For k = 0 To MaxStandards
                    For j = 0 To myNumberCouplingMeasurements - 1
                        mySdut(j).Fill(mySraw(j))
                        ' The nominal target has zero off-diagonal coupling, so the fit looks for
                        ' error terms that remove crosstalk from every standard at once.
                        mySdut(j).Element(1, 2) = toComplex(0, 0)
                        mySdut(j).Element(2, 1) = toComplex(0, 0)
                        If k > 0 And j = k - 1 Then
                            ' Example: with NumUncertainty 5.477 and a nominal residual of
                            ' 0.01+0.002j for that standard, its target off-diagonals become
                            ' -0.05477-0.01095j.
                            mySdut(j).Element(1, 2) = -NumUncertainty * toComplex(DeltaS(2 * j), DeltaS(2 * j + 1))
                            mySdut(j).Element(2, 1) = mySdut(j).Element(1, 2)
                        End If
                    Next j

                    ' Sets up a Levenberg-Marquardt solve with numBetas unknowns and 2N residuals
                    ' using numerical differences with step 0.001, so only the residual callback
                    ' is supplied and no Jacobian.
                    alglib.minlmcreatev(numBetas, numberResiduals, Betas, 0.001, state)
                    alglib.minlmsetcond(state, StoppingConditions0, StoppingConditions1, StoppingConditions2, StoppingConditions3)
                    alglib.minlmoptimize(state, AddressOf function2_fvec, Nothing, Nothing)
                    alglib.minlmresults(state, Betas, rep)

                    If MechanismList1.InitializeFlag Then
                        If k = 0 Then
                            ' myWeights gets N+1 zeroed slots on the first frequency and is then
                            ' accumulated over all frequencies.
                            If iRow = 1 Then ReDim myWeights(MaxStandards)
                            ' Re-evaluates the residuals at the fitted betas to fill DeltaS for
                            ' the shifted passes.
                            Call function2_fvec(Betas, DeltaS, Nothing)
                            For j = 0 To numBetas - 1
                                NominalBetas.Element(iRow, j + 2) = Betas(j)
                                ' Only the first numBetas residual entries are summed; the N >= 4
                                ' check keeps 2N at least numBetas, so the index stays in range.
                                ' RSS_residuals is not reset here.
                                RSS_residuals += DeltaS(j) ^ 2
                            Next j
                        Else
                            Call function2_fvec(Betas, DeltaS2, Nothing)
                            For j = 0 To numBetas - 1
                                ' Stores the beta shift caused by perturbing standard k-1 relative
                                ' to the nominal fit at this frequency.
                                ResidualBetas(k - 1).Element(iRow, j + 2) = (Betas(j) - NominalBetas.Element(iRow, j + 2))
                                myWeights(k - 1) += DeltaS2(j) ^ 2
                            Next j
                        End If
                    Else

                        Dim ind As Integer
                        ' Needs ResidualSVDBetas from an earlier initializing call; ind caps the
                        ' count at the shorter array, e.g. 5 components and 3 parameter values use
                        ' 3 components.
                        ind = ResidualSVDBetas.Length - 1
                        If ResidualSVDBetas.Length > myParameterValues.Length Then ind = myParameterValues.Length - 1

                        For i = 0 To ind
                            For j = 0 To numBetas - 1
                                ' Each component's beta column is weighted by its parameter value
                                ' and added to the nominal betas.
                                Betas(j) += myParameterValues(i) * ResidualSVDBetas(i).Element(iRow, j + 2)
                            Next j
                        Next i
                    End If


                    ' Only the k = 0 result is written; each complex beta goes to two column
                    ' pairs: Beta(0..1) to 4-5 and 10-11, Beta(2..3) to 14-15 and 20-21, and
                    ' Beta(4..5) to 24-25 and 30-31.
                    If k = 0 Then
                        myRealMatrix1.Element(iRow, 4) = Betas(0)
                        myRealMatrix1.Element(iRow, 5) = Betas(1)
                        myRealMatrix1.Element(iRow, 10) = Betas(0)
                        myRealMatrix1.Element(iRow, 11) = Betas(1)

                        myRealMatrix1.Element(iRow, 14) = Betas(2)
                        myRealMatrix1.Element(iRow, 15) = Betas(3)
                        myRealMatrix1.Element(iRow, 20) = Betas(2)
                        myRealMatrix1.Element(iRow, 21) = Betas(3)

                        ' In the full mode Beta(6..7) go to columns 8-9 and 26-27; any other
                        ' selection repeats Beta(2..3) there, as function2_fvec does for mySE12.
                        If myPullDownSelection2 <= 0 Then
                            myRealMatrix1.Element(iRow, 8) = Betas(6)
                            myRealMatrix1.Element(iRow, 9) = Betas(7)
                            myRealMatrix1.Element(iRow, 26) = Betas(6)
                            myRealMatrix1.Element(iRow, 27) = Betas(7)
                        Else
                            myRealMatrix1.Element(iRow, 8) = Betas(2)
                            myRealMatrix1.Element(iRow, 9) = Betas(3)
                            myRealMatrix1.Element(iRow, 26) = Betas(2)
                            myRealMatrix1.Element(iRow, 27) = Betas(3)
                        End If

                        myRealMatrix1.Element(iRow, 24) = Betas(4)
                        myRealMatrix1.Element(iRow, 25) = Betas(5)
                        myRealMatrix1.Element(iRow, 30) = Betas(4)
                        myRealMatrix1.Element(iRow, 31) = Betas(5)
                    End If

                Next k 'loop through calculating the otherwise residuals
            Next iRow

            ' PCA of the per-standard beta shifts is kept for later non-initializing calls.
            If MechanismList1.InitializeFlag Then ResidualSVDBetas = PCA(ResidualBetas, 1, False, False)

            getRealMatrix = ToArray(myRealMatrix1)

        End Function

        ''' <summary>
        ''' Residual callback for AlgLib: it sets the off-diagonals of the four error matrices from
        ''' Beta, corrects each standard's raw matrix and writes two entries per standard into
        ''' DeltaS; it fills the array it is given, so getRealMatrix also calls it directly to read
        ''' residuals.
        ''' </summary>
        Sub function2_fvec(ByVal Beta() As Double, ByVal DeltaS() As Double, ByVal obj As Object)
            mySE11.Element(1, 2) = toComplex(Beta(0), Beta(1))
            mySE11.Element(2, 1) = toComplex(Beta(0), Beta(1))
            mySE21.Element(1, 2) = toComplex(Beta(2), Beta(3))
            mySE21.Element(2, 1) = toComplex(Beta(2), Beta(3))
            ' Only selections 0 and -1 give mySE12 its own two complex terms; any higher selection
            ' ties it to Beta(2..3), so six betas suffice in those modes.
            If myPullDownSelection2 <= 0 Then
                mySE12.Element(1, 2) = toComplex(Beta(4), Beta(5))
                mySE12.Element(2, 1) = toComplex(Beta(6), Beta(7))
            Else
                mySE12.Element(1, 2) = toComplex(Beta(2), Beta(3))
                mySE12.Element(2, 1) = toComplex(Beta(2), Beta(3))
            End If
            mySE22.Element(1, 2) = toComplex(Beta(4), Beta(5))
            mySE22.Element(2, 1) = toComplex(Beta(4), Beta(5))

            Dim mySAP As New ComplexMatrix(2, 2)
            Dim mySactual As New ComplexMatrix(2, 2), i As Integer
            For i = 0 To myNumberCouplingMeasurements - 1
                mySAP = (mySraw(i) - mySE11) ^ -1
                ' Solves Sm = E11 + E12·Sa·(I − E22·Sa)^-1·E21 for the actual Sa, with ^ -1 as the
                ' matrix inverse, then subtracts the target.
                mySactual = (mySE21 * mySAP * mySE12 + mySE22) ^ -1 - mySdut(i)
                'use only one cross-talk measurement
                DeltaS(i * 2) = (mySactual.Element(1, 2).Re + mySactual.Element(2, 1).Re) / 2
                DeltaS(i * 2 + 1) = (mySactual.Element(1, 2).Im + mySactual.Element(2, 1).Im) / 2
            Next i
        End Sub

    End Class

    <System.SerializableAttribute()> _
    Partial Public Class Post_InternalCouplingModel_old
        Implements ICloneable


        ''' <summary>
        ''' Indices stay -1 until setPullDownSelections assigns them.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""


        ''' <summary>
        ''' Stays 0 unless set, and GetOutputNames sizes its result from it.
        ''' </summary>
        Private myNumberCouplingMeasurements As Integer = 0

        Private myFirstTime As Boolean = True
        Private myRealMatrix0 As RealMatrix

        Private mySE11 As New ComplexMatrix(2, 2)
        Private mySE21 As New ComplexMatrix(2, 2)
        Private mySE12 As New ComplexMatrix(2, 2)
        Private mySE22 As New ComplexMatrix(2, 2)

        Private mySraw() As ComplexMatrix 'a measure of excitation power
        Private mySdut() As ComplexMatrix 'a measure of reflected power

        ''' <summary>
        ''' Deep copy through a BinaryFormatter round trip in memory; every field, including the
        ''' RealMatrix and ComplexMatrix ones, must be serializable or Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim stream As New MemoryStream
            'and a binary formatter
            Dim formatter As New BinaryFormatter()
            'Serialize to the stream
            formatter.Serialize(stream, Me)
            'Rewind
            stream.Seek(0, System.IO.SeekOrigin.Begin)
            Return CType(formatter.Deserialize(stream), Post_InternalCouplingModel_old)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                'return true so that the mechanisms will not destroy the subsequent measurements following this one.
                'Instead the Multi Boxes List will be passed to the mechanism via the last call to getMeasurements.
                getAllMultipleMeasurementsAtOnce = True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                getMultipleMeasurements = ("Corrected Measurments of Coupling Standards (.s2p)")
            End Get
        End Property

        ''' <summary>
        ''' One flag per pull-down, all False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()

            Get
                Return (New Boolean() {False, False, False})
            End Get
        End Property


        Public ReadOnly Property getNameList() As String()
            'These are fordefault getMesurement names for those that do not intercept the getMeasurements subroutine
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            'These are fordefault getMesurement names for those that do not intercept the getMeasurements subroutine
            Get
                ' Accepted input and output extensions, including the .s4p result type.
                Return (New String() {".s2p", ".meas", ".meas_archive", ".s4p"})
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            'These are used if not getMesurement names for those that do not intercept the getMeasurements subroutine
            Get
                Return -2
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property


        Public ReadOnly Property getPullDownList1() As String()

            Get
                ' The index chosen here is what setPullDownSelections stores in
                ' myPullDownSelection1; each entry names one stopping rule and tolerance.
                Return New String() {"Gradient stopping condition (eps=0.000001)", _
                    "Gradient stopping condition (eps=0.00001)", _
                    "Gradient stopping condition (eps=0.0001)", _
                    "Norm stopping condition (eps=0.0001)", _
                    "Norm stopping condition (eps=0.001)", _
                    "Norm stopping condition (eps=0.01)", _
                    "Delta x stopping condition (eps=0.000001)", _
                    "Delta x stopping condition (eps=0.00001)", _
                    "Delta x stopping condition (eps=0.0001)"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()

            Get
                ' Indices 1, 3 and 5 are the symmetric variants; the chosen index is stored in
                ' myPullDownSelection2.
                Return New String() {"Solve full coupling model", _
                                     "Solve symmetric coupling model (S14=S23)", _
                                     "Full model, calibration terms only", _
                                     "Symmetric model, calibration terms only", _
                                     "Full model, third-tier DUT terms only", _
                                     "Symmetric model, third-tier DUT terms only"}

            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()

            Get
                ' Index 0 is one mechanism per standard; any index n from 1 to 20 names n+3
                ' mechanisms.
                Return New String() {"Assume one independent error mechanism per std", _
                                     "Four independent error mechanisms total", _
                                     "Five independent error mechanisms total", _
                                     "Six independent error mechanisms total", _
                                     "Seven independent error mechanisms total", _
                                     "Eight independent error mechanisms total", _
                                     "Nine independent error mechanisms total", _
                                     "Ten independent error mechanisms total", _
                                     "11 independent error mechanisms total", _
                                     "12 independent error mechanisms total", _
                                     "13 independent error mechanisms total", _
                                     "14 independent error mechanisms total", _
                                     "15 independent error mechanisms total", _
                                     "16 independent error mechanisms total", _
                                     "17 independent error mechanisms total", _
                                     "18 independent error mechanisms total", _
                                     "19 independent error mechanisms total", _
                                     "20 independent error mechanisms total", _
                                     "21 independent error mechanisms total", _
                                     "22 independent error mechanisms total", _
                                     "23 independent error mechanisms total"}
            End Get
        End Property

        ''' <summary>
        ''' Expects at least three values in pull-down order; a shorter array throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            'This is the description text for the Sub SetTextBoxDefaultModel near the end of Mechanisms
            Get
                getTextBoxDescription = ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property


        Public ReadOnly Property getDescription() As String()
            'This description is translated from Latex to Rich Text in the "Show Description of Model" Box
            Get
                Return New String() {"This post processor prototypes creating a correlated second-tier VNA S-parameter interior-crosstalk calibration model " _
                    & "to correct for coupling. This second-tier correction should be applied to DUT data corrected by the VNA Uncertainty Calculator. " _
                    & "Once tested out, this should be integrated in with the VNA Uncertainty Calculator.", _
                    Nothing, _
                    "The post processor creates residuals of the fit that can be fed into the combine program, along with the nominal coupling correction, " _
                    & "to add uncertainty due to lack of fit to the error analysis.", _
                    Nothing, _
                    "The nominal solution should be passed to the combine program as the ideal solution, and the combine program should be set to solve for " _
                    & "the probability distribution function of the nominal input .s4p files, not the mean.", _
                    Nothing, _
                    "Default frequency list comes from the VNA S-parameter calibration model.", _
                    Nothing, _
                    "Written by LorraRex."}
            End Get
        End Property

        ''' <summary>
        ''' Matches the .s4p matrix type of the fitted result.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s4p"
            End Get
        End Property


        Public ReadOnly Property getTitle() As String

            Get
                Return "Prototype VNA Coupling Correction."
            End Get

        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            'Change these settings for setting the value of items in the list that correspond to conditional probabilities.
            'This enables user selection and storage of conditional probabilities in the combine program's ValueList window.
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
            'set the names in a string array the same length as the size of the data matrix you're returning.
            Get
                ' N+1 slots: slot 0 names the nominal correction and slots 1..N each standard's
                ' residual; with 5 standards that gives \Nominal and \CouplingResidual1 through
                ' \CouplingResidual5, and with 0 only \Nominal.
                Dim mystr(myNumberCouplingMeasurements) As String
                mystr(0) = "\Nominal"
                Dim i As Integer
                For i = 1 To myNumberCouplingMeasurements
                    mystr(i) = "\CouplingResidual" & i.ToString
                Next
                Return mystr
            End Get
        End Property


    End Class

End Module
