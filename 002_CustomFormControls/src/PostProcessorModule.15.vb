' Fits a coupling (crosstalk) error model to measured coupling standards at each frequency with
' the alglib Levenberg-Marquardt solver, and returns the fitted terms as a four-port correction.
' Both classes expose the same properties, which a host reads for titles, file extensions,
' pull-down lists and output names, and both deep-copy themselves through binary serialization. In
' the first class, the pull-down selections, stopping conditions and residual parameter values are
' set before getRealMatrix runs. Its initializing call stores each standard's residual and a
' weight, and later calls feed them back as targets, so each residual becomes its own output. The
' second class adds a pull-down for the number of independent error mechanisms.
Imports System.IO
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions

Partial Public Module PostProcessorModule

    ''' <summary>
    ''' Fits all coupling standards together at each frequency, so the host passes every measurement
    ''' in one getRealMatrix call.
    ''' </summary>
    <Serializable()> _
    Public Class Post_InternalCouplingModel_AllAtOnce
        Implements System.ICloneable

        ''' <summary>
        ''' Index chosen in each of the three pull-downs, or -1 if none has been set. Only the
        ''' second one is read by the fitting code, and there -1 behaves like 0: full model, eight
        ''' Beta values and the sqrt(N + 1) factor.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' Count of coupling standards, taken from the input length in getRealMatrix. It sizes the
        ''' residual vector at two entries per standard, and the output name list.
        ''' </summary>
        Private myNumberCouplingMeasurements As Integer = 0
        Private myFirstTime As Boolean = True
        Private myRealMatrix0 As RealMatrix

        ' These return the corrected Deembedded network two-port data and standards, Excluding particular Effects:
        Private mySE11 As New ComplexMatrix(2, 2)      ' Ignore Reflection Errors
        ''' <summary>
        ''' Error-box matrices rebuilt from Beta on every function2_fvec call. Only their
        ''' off-diagonals are fitted; getRealMatrix fixes the diagonals of mySE21 and mySE12 to 1.
        ''' </summary>
        Private mySE21 As New ComplexMatrix(2, 2)      ' Ignore Attenuation Errors
        Private mySE12 As New ComplexMatrix(2, 2)      ' Ignore Crosstalk Errors
        Private mySE22 As New ComplexMatrix(2, 2)      ' Ignore Effects of Load Match

        Private myParameterValues() As Double
        ''' <summary>
        ''' One column of per-frequency complex residuals per standard. Filled only on the
        ''' initializing call and read back on every later call.
        ''' </summary>
        Private ResidualYs() As ComplexMatrix
        ''' <summary>
        ''' At the current frequency, mySraw(g) is standard g's measured 2x2 matrix and mySdut(g)
        ''' the target it should correct to. Both are refilled per frequency before the solver reads
        ''' them through function2_fvec.
        ''' </summary>
        Private mySraw() As ComplexMatrix
        Private mySdut() As ComplexMatrix

        ''' <summary>
        ''' Four solver settings, passed in this order to alglib.minlmsetcond; element 3 is rounded
        ''' to an Integer iteration limit.
        ''' </summary>
        Private myStoppingConditions(3) As Double

        ''' <summary>
        ''' Per-standard scale for residuals, used only on Monte Carlo passes. Values lie between 0
        ''' and 5, or are exactly 1 for a standard with all-zero residuals.
        ''' </summary>
        Private myWeights() As Double

        ''' <summary>
        ''' Mean over standards of each standard's summed squared residual magnitude across all
        ''' frequencies. It is added to on each initializing call.
        ''' </summary>
        Private RSS_residuals As Double = 0

        ''' <summary>
        ''' Deep copy made by serializing to memory and reading it back, so every field, matrices
        ''' included, must be serializable. The copy shares no arrays with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim pp As MemoryStream = New MemoryStream()
            Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(pp, Me)
            pp.Seek(0, SeekOrigin.Begin)
            Return CType(bf.Deserialize(pp), Post_InternalCouplingModel_AllAtOnce)
        End Function


        Public ReadOnly Property getAllMultipleMeasurementsAtOnce As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements As String
            Get
                Return "Corrected Measurments of Coupling Standards (.s2p)"
            End Get
        End Property

        ''' <summary>
        ''' One reset flag per pull-down, all False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Dim AnswerArray() As Boolean = {False, False, False}
                Return AnswerArray
            End Get
        End Property

        ''' <summary>
        ''' One residual parameter per coupling measurement, which matches the myParameterValues(gI)
        ''' lookup in getRealMatrix and the CouplingResidual output names.
        ''' </summary>
        Default Public ReadOnly Property NumberOfResidualParameters(ByVal NumberMultipleModelInput As Integer) As Integer
            Get
                Return NumberMultipleModelInput
            End Get
        End Property
        ''' <summary>
        ''' Copies into a fresh array, so later changes to the caller's array don't reach the fit.
        ''' An empty input gives an empty array.
        ''' </summary>
        Public WriteOnly Property ResidualParameterValues() As Double()
            Set(ByVal value() As Double)
                ReDim myParameterValues(value.Length - 1)
                For mI As Integer = 0 To value.Length - 1
                    myParameterValues(mI) = value(mI)
                Next
            End Set
        End Property
        ''' <summary>
        ''' Needs at least four elements: extra ones are ignored, and fewer throw
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public WriteOnly Property setStoppingConditions() As Double()
            Set(ByVal value() As Double)
                For J As Integer = 0 To 3
                    myStoppingConditions(J) = value(J)
                Next
            End Set
        End Property


        Public ReadOnly Property getNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim allowableextensions() As String = {".s2p", ".meas", ".meas_archive", ".s4p"}
                Return allowableextensions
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

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Index stored in myPullDownSelection2. Odd indices 1, 3 and 5 are the symmetric models
        ''' and drop two Beta values. The pairs 0-1, 2-3 and 4-5 pick the degrees-of-freedom factor
        ''' in getRealMatrix.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim ProcedureList() As String = _
                    {"Solve full coupling model, cal and DUT terms", _
                     "Solve full symmetric coupling model (S14=S23)", _
                     "Full model, calibration terms only", _
                     "Symmetric model, calibration terms only", _
                     "Full model, third-tier DUT terms only", _
                     "Symmetric model, third-tier DUT terms only"}
                Return ProcedureList
            End Get
        End Property


        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Expects three elements, one per pull-down, in list order.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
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
            Set(ByVal myString As String)
                myTextBoxContents = myString
            End Set
        End Property

        ''' <summary>
        ''' Only even indices are filled; odd entries stay Nothing.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim Answer(8) As String
                Answer(0) = "This post processor creates a correlated second-tier VNA S-parameter 16-term interior-crosstalk calibration model to correct for coupling. This second-tier correction should be applied to DUT data corrected by the VNA Uncertainty Calculator."
                Answer(2) = "The post processor also calculates uncertainty due to lack of fit to the coupling error model, and adds these uncertainties to other sources of uncertainty. The approach is based on C. F. J. Wu, Jackknife,, Bootstrap and Other Resampling Methods in Regression Analysis, Dec. 1986, Section 7."
                Answer(4) = "Approximate error due to DUT coupling can be added as well, based on the assumption that the DUT and coupling standards have similar crosstalk behavior and deviations from the coupling model."
                Answer(6) = "Default frequency list comes from the VNA S-parameter calibration model."
                Answer(8) = "Written by Jordan Blake."
                Return Answer
            End Get

        End Property


        ''' <summary>
        ''' Residual callback for alglib.minlmoptimize. It builds the error boxes from Beta,
        ''' corrects each standard's raw matrix through them, and writes two residuals per standard,
        ''' so DeltaS must hold 2 * myNumberCouplingMeasurements entries. The obj argument is not
        ''' read.
        ''' </summary>
        Public Sub function2_fvec(ByVal Beta() As Double, ByVal DeltaS() As Double, ByVal obj As Object)
            mySE11.Element(1, 2) = toComplex(Beta(0), Beta(1))
            mySE11.Element(2, 1) = toComplex(Beta(0), Beta(1))
            mySE21.Element(1, 2) = toComplex(Beta(2), Beta(3))
            mySE21.Element(2, 1) = toComplex(Beta(2), Beta(3))
            ' In the full model (index 0 or unset), mySE12 gets its own off-diagonals from Beta(4)
            ' to Beta(7). Any other index makes mySE12 repeat mySE21's Beta(2) and Beta(3).
            If myPullDownSelection2 <= 0 Then
                mySE12.Element(1, 2) = toComplex(Beta(4), Beta(5))
                mySE12.Element(2, 1) = toComplex(Beta(6), Beta(7))
            Else
                mySE12.Element(1, 2) = toComplex(Beta(2), Beta(3))
                mySE12.Element(2, 1) = toComplex(Beta(2), Beta(3))
            End If
            mySE22.Element(1, 2) = toComplex(Beta(4), Beta(5))
            mySE22.Element(2, 1) = toComplex(Beta(4), Beta(5))
            Dim mySdut2corP As New ComplexMatrix(2, 2)
            Dim Interm12 As New ComplexMatrix(2, 2)
            For J As Integer = 0 To myNumberCouplingMeasurements - 1
                ' Corrects the raw matrix through the error boxes and subtracts the target. At a
                ' perfect fit, the off-diagonals of the difference are zero.
                Interm12 = (mySraw(J) - mySE11) ^ (-1)
                mySdut2corP = ((mySE21 * Interm12 * mySE12 + mySE22) ^ (-1)) - mySdut(J)
                ' The two off-diagonal errors are averaged into one complex residual per standard,
                ' with the real part at 2J and the imaginary part at 2J+1. For J = 2 they land in
                ' DeltaS(4) and DeltaS(5).
                DeltaS(J * 2) = (mySdut2corP.Element(1, 2).Re + mySdut2corP.Element(2, 1).Re) / 2
                DeltaS(J * 2 + 1) = (mySdut2corP.Element(1, 2).Im + mySdut2corP.Element(2, 1).Im) / 2
            Next

        End Sub

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s4p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "VNA Coupling Correction."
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
        ''' Returns myNumberCouplingMeasurements + 1 names: Nominal first, then one per standard.
        ''' Five standards give Nominal plus CouplingResidual1 to CouplingResidual5. Before
        ''' getRealMatrix has run the count is 0, so only Nominal is returned.
        ''' </summary>
        Public ReadOnly Property GetOutputNames() As String()
            Get
                Dim Answer(myNumberCouplingMeasurements) As String
                Answer(0) = "\Nominal"
                For J As Integer = 1 To myNumberCouplingMeasurements
                    Answer(J) = "\CouplingResidual" & J.ToString
                Next

                Return Answer
            End Get
        End Property

        ''' <summary>
        ''' Fits the coupling model at each frequency and returns the four-port result, with
        ''' frequency in column 1 and each fitted complex term at two column pairs. The initializing
        ''' pass also corrects every standard with the nominal fit to store residuals and weights.
        ''' Later passes swap each standard's zero transmission target for its scaled stored
        ''' residual, so each residual parameter perturbs the fit.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()


            Dim ReturnRealMatrix As New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
            ReturnRealMatrix.Vector(1) = MechanismList1.FrequencyList
            ' These four columns are set to 1 at every frequency and never written by the fit, so
            ' they are present even in the early return.
            For F As Integer = 1 To (MechanismList1.FrequencyList.NRows)
                ReturnRealMatrix.Element(F, 6) = 1
                ReturnRealMatrix.Element(F, 18) = 1
                ReturnRealMatrix.Element(F, 16) = 1
                ReturnRealMatrix.Element(F, 28) = 1
            Next

            myNumberCouplingMeasurements = MultipleModelInput.Length
            ' Four or more standards are required. With fewer, the error is reported on
            ' MechanismList1 and the matrix is returned holding only frequencies and unit columns.
            If myNumberCouplingMeasurements < 4 Then
                MechanismList1.ErrorReport = _
                    "Not enough corrected coupling matrices!"
                MechanismList1.FatalError = True
                Dim output2 As Object = ReturnRealMatrix
                Dim output3() As Object = ToArray(output2)
                ReturnRealMatrix = CType(output2, RealMatrix)
                Return output3
            End If

            Dim CouplingDFFactor As Double = 1
            ' Scales the stored residuals by pull-down pair. With 8 standards, indices -1 to 1
            ' give sqrt(9) = 3, indices 4 and 5 give sqrt(8), about 2.83, and indices 2 and 3 give
            ' 1. Indices outside -1 to 5 keep the default of 1.
            Select Case myPullDownSelection2
                Case -1, 0, 1
                    CouplingDFFactor = Math.Sqrt(myNumberCouplingMeasurements + 1)
                Case 2, 3
                    CouplingDFFactor = 1.0
                Case 4, 5
                    CouplingDFFactor = Math.Sqrt(myNumberCouplingMeasurements)
            End Select

            Dim ReadSParams() As RealMatrix
            ReDim mySraw(myNumberCouplingMeasurements - 1)
            ReDim mySdut(myNumberCouplingMeasurements - 1)
            ReDim ReadSParams(myNumberCouplingMeasurements - 1)
            For gI As Integer = 0 To myNumberCouplingMeasurements - 1
                ' MultipleModelInput holds Objects, so getSParams is a late-bound call resolved at
                ' run time.
                ReadSParams(gI) = MultipleModelInput(gI).getSParams(MechanismList1)

                mySraw(gI) = New ComplexMatrix(2, 2)
                mySdut(gI) = New ComplexMatrix(2, 2)

            Next

            ' function2_fvec writes only off-diagonals, so these unit diagonals hold through every
            ' solver evaluation.
            mySE12.Element(1, 1) = toComplex(1, 0)
            mySE12.Element(2, 2) = toComplex(1, 0)
            mySE21.Element(1, 1) = toComplex(1, 0)
            mySE21.Element(2, 2) = toComplex(1, 0)

            ' Eight unknowns (four complex terms) for the full models, six for the symmetric
            ' indices 1, 3 and 5.
            Dim NumberOfBeta As Integer = 8
            If myPullDownSelection2 = 1 Or myPullDownSelection2 = 3 Or myPullDownSelection2 = 5 Then NumberOfBeta -= 2

            ' Declared once outside the frequency loop and overwritten by minlmresults, so each
            ' frequency's search starts from the previous frequency's solution. The first search
            ' starts from zeros.
            Dim Beta(NumberOfBeta - 1) As Double


            ' Residual storage is allocated only on the initializing call; later calls depend on
            ' these arrays already holding data.
            If MechanismList1.InitializeFlag Then
                ReDim ResidualYs(myNumberCouplingMeasurements - 1)
                ReDim myWeights(myNumberCouplingMeasurements - 1)

                For gI As Integer = 0 To myNumberCouplingMeasurements - 1
                    ResidualYs(gI) = New ComplexMatrix(ReturnRealMatrix.NRows, 1)
                    myWeights(gI) = 0.0
                Next
            End If

            ' Passed to minlmcreatev as the number of residual functions. It must equal the 2 * N
            ' entries that function2_fvec writes, for example 12 for 6 standards.
            Dim MaxFunctionEvaluations As Integer = myNumberCouplingMeasurements * 2
            Dim epsilonAbs As Double = myStoppingConditions(0)
            Dim epsilonRel As Double = myStoppingConditions(1)
            Dim epsilonGradient As Double = myStoppingConditions(2)
            Dim maxIterations As Integer = CType((myStoppingConditions(3)), Integer)

            Dim OptimizationState As New alglib.minlmstate
            Dim report As New alglib.minlmreport()

            For F As Integer = 1 To MechanismList1.FrequencyList.NRows
                For gI As Integer = 0 To myNumberCouplingMeasurements - 1


                    ' The target keeps the raw reflection terms but has zero transmission, so on
                    ' the initializing pass the fit drives the corrected off-diagonals toward
                    ' zero.
                    mySraw(gI).Fill(ReadSParams(gI).SMatrix(F))
                    mySdut(gI).Fill(mySraw(gI))
                    mySdut(gI).Element(1, 2) = toComplex(0, 0)
                    mySdut(gI).Element(2, 1) = toComplex(0, 0)

                    If Not MechanismList1.InitializeFlag Then

                        If MechanismList1.IsMonteCarloSimulation Then

                            ' On a Monte Carlo pass, the target transmission is the stored
                            ' residual scaled by the degrees-of-freedom factor, this standard's
                            ' parameter value and its weight. Both off-diagonals get the same
                            ' value.
                            mySdut(gI).Element(1, 2) = CouplingDFFactor * myParameterValues(gI) * myWeights(gI) * ResidualYs(gI).Element(F, 1)
                            mySdut(gI).Element(2, 1) = mySdut(gI).Element(1, 2)
                        Else
                            ' Inflates the residual for the parameters the fit uses up, dividing
                            ' 2N residuals by 2N minus NumberOfBeta. With N = 6 and 8 Beta values,
                            ' 12 / (12 - 8) = 3, and its square root is about 1.73. Here / is
                            ' floating-point division.
                            Dim SDFactor As Double _
                                = (2 * myNumberCouplingMeasurements / (2 * myNumberCouplingMeasurements - NumberOfBeta))

                            mySdut(gI).Element(1, 2) = CouplingDFFactor * myParameterValues(gI) * Math.Sqrt(SDFactor) * ResidualYs(gI).Element(F, 1)
                            mySdut(gI).Element(2, 1) = mySdut(gI).Element(1, 2)
                        End If

                    End If
                Next
                ' Builds a new solver state at each frequency, with a numerically differentiated
                ' Jacobian using step 0.001.
                alglib.minlmcreatev(NumberOfBeta, MaxFunctionEvaluations, Beta, 0.001, OptimizationState)
                alglib.minlmsetcond(OptimizationState, epsilonAbs, epsilonRel, epsilonGradient, maxIterations)
                ' The solver calls function2_fvec repeatedly, and that callback reads the mySraw
                ' and mySdut values filled just above for this frequency.
                alglib.minlmoptimize(OptimizationState, AddressOf function2_fvec, Nothing, Nothing)
                alglib.minlmresults(OptimizationState, Beta, report)

                ' Each complex term is written at two column pairs, which keeps mirrored positions
                ' of the four-port equal.
                ReturnRealMatrix.Element(F, 4) = Beta(0)
                ReturnRealMatrix.Element(F, 5) = Beta(1)
                ReturnRealMatrix.Element(F, 10) = Beta(0)
                ReturnRealMatrix.Element(F, 11) = Beta(1)

                ReturnRealMatrix.Element(F, 14) = Beta(2)
                ReturnRealMatrix.Element(F, 15) = Beta(3)
                ReturnRealMatrix.Element(F, 20) = Beta(2)
                ReturnRealMatrix.Element(F, 21) = Beta(3)
                ' Same branch as function2_fvec: the full model writes its separate term from
                ' Beta(6) and Beta(7); otherwise the Beta(2) and Beta(3) term is repeated.
                If myPullDownSelection2 <= 0 Then
                    ReturnRealMatrix.Element(F, 8) = Beta(6)
                    ReturnRealMatrix.Element(F, 9) = Beta(7)
                    ReturnRealMatrix.Element(F, 26) = Beta(6)
                    ReturnRealMatrix.Element(F, 27) = Beta(7)
                Else
                    ReturnRealMatrix.Element(F, 8) = Beta(2)
                    ReturnRealMatrix.Element(F, 9) = Beta(3)
                    ReturnRealMatrix.Element(F, 26) = Beta(2)
                    ReturnRealMatrix.Element(F, 27) = Beta(3)
                End If

                ReturnRealMatrix.Element(F, 24) = Beta(4)
                ReturnRealMatrix.Element(F, 25) = Beta(5)
                ReturnRealMatrix.Element(F, 30) = Beta(4)
                ReturnRealMatrix.Element(F, 31) = Beta(5)
            Next

            If MechanismList1.InitializeFlag Then
                ' A calibration built from the fit just computed, used here only to correct the
                ' standards.
                Dim CorrectedMechanismList As New MechanismList(MechanismList1.FrequencyList, 1.0, 0.0, False, "", 0, False, 0.0, False, 0.0, 0.0, 0.0, 5, 0.001)
                CorrectedMechanismList.PreSolution = ReturnRealMatrix

                Dim CorrectedStandard As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")

                For gI As Integer = 0 To myNumberCouplingMeasurements - 1

                    ' Each standard is refilled from its raw data, then corrected through
                    ' Calibrate using the nominal fit.
                    CorrectedStandard.Fill(ReadSParams(gI))
                    CorrectedStandard.Calibrate(CorrectedMechanismList, True)

                    For F As Integer = 1 To (MechanismList1.FrequencyList.NRows)
                        ' The residual is the mean of the complex values in columns 4-5 and 6-7,
                        ' which mirrors the averaging that function2_fvec minimizes.
                        ResidualYs(gI).Element(F, 1) = 0.5 * (toComplex(CorrectedStandard.Element(F, 4), CorrectedStandard.Element(F, 5)) _
                                              + toComplex(CorrectedStandard.Element(F, 6), CorrectedStandard.Element(F, 7)))
                        Dim TemporaryComplexStroage As Complex_Number_Class.Complex = ResidualYs(gI).Element(F, 1)
                        RSS_residuals += TemporaryComplexStroage.Re * TemporaryComplexStroage.Re + _
                                         TemporaryComplexStroage.Im * TemporaryComplexStroage.Im
                    Next

                Next

                ' Dividing by the standard count gives a mean per-standard sum of squares. It is
                ' not divided by the number of frequencies.
                RSS_residuals /= myNumberCouplingMeasurements

                For gI As Integer = 0 To myNumberCouplingMeasurements - 1
                    Dim TemporaryWeight As Double = 0
                    For F As Integer = 1 To MechanismList1.FrequencyList.NRows
                        Dim TemporaryComplexStroage As Complex_Number_Class.Complex = ResidualYs(gI).Element(F, 1)
                        TemporaryWeight += TemporaryComplexStroage.Re * TemporaryComplexStroage.Re + _
                                           TemporaryComplexStroage.Im * TemporaryComplexStroage.Im
                    Next
                    ' A weight rescales a standard's residual energy to the mean. With a mean of
                    ' 4e-6 and a standard's sum of 1e-6, the weight is sqrt(4) = 2. A standard
                    ' whose residuals are all zero gets weight 1, which avoids dividing by zero.
                    If TemporaryWeight = 0 Then
                        TemporaryWeight = 1

                    Else
                        TemporaryWeight = Math.Sqrt(RSS_residuals / TemporaryWeight)
                        ' Caps amplification of very small residuals: a sum of 1e-8 against 4e-6
                        ' would give 20, which is cut to 5.
                        If TemporaryWeight > 5 Then TemporaryWeight = 5
                    End If
                    myWeights(gI) = TemporaryWeight
                Next
            End If


            ' The result is handed back as an Object array through ToArray.
            Dim output11 As Object = ReturnRealMatrix
            Dim output12() As Object = ToArray(output11)
            ReturnRealMatrix = CType(output11, RealMatrix)
            Return output12
        End Function


    End Class

    <Serializable()> _
    Partial Public Class Post_InternalCouplingModel_N_P
        Implements System.ICloneable

        ''' <summary>
        ''' Same pull-down state as the first class; here the third pull-down also has its own list.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Private myNumberCouplingMeasurements As Integer = 0
        Private myFirstTime As Boolean = True
        Private myRealMatrix0 As RealMatrix

        ' These return the corrected Deembedded network two-port data and standards, Excluding particular Effects:
        Private mySE11 As New ComplexMatrix(2, 2)      ' Ignore Reflection Errors
        Private mySE21 As New ComplexMatrix(2, 2)      ' Ignore Attenuation Errors
        Private mySE12 As New ComplexMatrix(2, 2)      ' Ignore Crosstalk Errors
        Private mySE22 As New ComplexMatrix(2, 2)      ' Ignore Effects of Load Match

        Private mySraw() As ComplexMatrix
        Private mySdut() As ComplexMatrix
        Private myParameterValues() As Double
        Private NominalBetas As RealMatrix
        Private ResidualBetas() As RealMatrix
        Private ResidualSVDBetas() As RealMatrix
        Private myStoppingConditions(3) As Double

        ''' <summary>
        ''' Starts as a one-element array rather than Nothing.
        ''' </summary>
        Private myWeights(0) As Double

        Private RSS_residuals As Double = 0

        ''' <summary>
        ''' Deep copy by binary serialization, so every field must be serializable and the copy
        ''' shares no arrays with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim pp As MemoryStream = New MemoryStream()
            Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            bf.Serialize(pp, Me)
            pp.Seek(0, SeekOrigin.Begin)
            Return CType(bf.Deserialize(pp), Post_InternalCouplingModel_N_P)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements As String
            Get
                Return "Corrected Measurments of Coupling Standards (.s2p)"
            End Get
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Dim AnswerArray() As Boolean = {False, False, False}
                Return AnswerArray
            End Get
        End Property

        ''' <summary>
        ''' One residual parameter per coupling measurement, as in the first class.
        ''' </summary>
        Default Public ReadOnly Property NumberOfResidualParameters(ByVal NumberMultipleModelInput As Integer) As Integer
            Get
                Return NumberMultipleModelInput
            End Get
        End Property
        ''' <summary>
        ''' Copies into a fresh array, so the caller's array is not shared.
        ''' </summary>
        Public WriteOnly Property ResidualParameterValues() As Double()
            Set(ByVal value() As Double)
                ReDim myParameterValues(value.Length - 1)
                For mI As Integer = 0 To value.Length - 1
                    myParameterValues(mI) = value(mI)
                Next
            End Set
        End Property
        ''' <summary>
        ''' Needs at least four elements; fewer throw IndexOutOfRangeException.
        ''' </summary>
        Public WriteOnly Property setStoppingConditions() As Double()
            Set(ByVal value() As Double)
                For J As Integer = 0 To 3
                    myStoppingConditions(J) = value(J)
                Next
            End Set
        End Property


        Public ReadOnly Property getNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim allowableextensions() As String = {".s2p", ".meas", ".meas_archive", ".s4p"}
                Return allowableextensions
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

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim ProcedureList() As String = _
                    {"Solve full coupling model, cal and DUT terms", _
                     "Solve full symmetric coupling model (S14=S23)", _
                     "Full model, calibration terms only", _
                     "Symmetric model, calibration terms only", _
                     "Full model, third-tier DUT terms only", _
                     "Symmetric model, third-tier DUT terms only"}
                Return ProcedureList
            End Get
        End Property


        ''' <summary>
        ''' Index 0 assumes one mechanism per standard. Any index k from 1 on means k + 3 mechanisms
        ''' in total, so index 1 is four and index 20 is twenty-three.
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Dim ProcedureList() As String = _
                    {"Assume one independent error mechanism per std", _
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
                Return ProcedureList
            End Get
        End Property
        ''' <summary>
        ''' Expects three elements; the third holds the mechanism-count index from getPullDownList3.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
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
            Set(ByVal myString As String)
                myTextBoxContents = myString
            End Set
        End Property

        ''' <summary>
        ''' Only even indices are filled; odd entries stay Nothing.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim Answer(8) As String
                Answer(0) = "This post processor creates a correlated second-tier VNA S-parameter 16-term interior-crosstalk calibration model to correct for coupling. This second-tier correction should be applied to DUT data corrected by the VNA Uncertainty Calculator."
                Answer(2) = "The post processor also calculates uncertainty due to lack of fit to the coupling error model, and adds these uncertainties to other sources of uncertainty."
                Answer(4) = "Approximate error due to DUT coupling can be added as well, based on the assumption that the DUT and coupling standards have similar crosstalk behavior and deviations from the coupling model."
                Answer(6) = "Default frequency list comes from the VNA S-parameter calibration model."
                Answer(8) = "Written by Jordan Blake."
                Return Answer
            End Get

        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s4p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "VNA Coupling Correction."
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
        ''' The name count follows myNumberCouplingMeasurements, which starts at 0, so until it is
        ''' set only Nominal is returned.
        ''' </summary>
        Public ReadOnly Property GetOutputNames() As String()
            Get
                Dim Answer(myNumberCouplingMeasurements) As String
                Answer(0) = "\Nominal"
                For J As Integer = 1 To myNumberCouplingMeasurements
                    Answer(J) = "\CouplingResidual" & J.ToString
                Next

                Return Answer
            End Get
        End Property

    End Class
End Module
