' Fits per-frequency internal coupling (crosstalk) terms of a two-port error model to corrected
' measurements of several coupling standards, using the alglib Levenberg–Marquardt solver (minlm).
' getRealMatrix loads each standard into mySraw and builds target matrices mySdut; minlmoptimize
' then calls function2_fvec repeatedly, which writes the trial Beta into the shared
' mySE11/mySE21/mySE12/mySE22 matrices and returns the mismatch against each target. Each
' frequency's fitted Beta is copied into a 33-column .s4p result. On the initialize pass it also
' stores per-standard residuals and weights in fields; later passes read them to perturb the
' targets, so the initialize call must come first on the same instance.
Imports System.Math
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.CompilerServices
Imports Complex_Number_Class
Imports alglib

Partial Public Module PostProcessorModule

    Partial Public Class Post_InternalCouplingModel
        Implements System.ICloneable


        ''' <summary>
        ''' Same fit as getRealMatrix, writing into mySolution; only selection 1 drops the two extra
        ''' unknowns, and when not initializing the targets are filled from ResidualYs scaled by the
        ''' parameter value and sqrt(dof_factor).
        ''' </summary>
        Private Sub FindBeta(ByRef MechanismList1 As MechanismList, ByRef mySolution As RealMatrix, ByRef mySPmeas() As RealMatrix, Optional ByRef ResidualYs() As ComplexMatrix = Nothing)

            ' Column 1 holds frequency; the four real parts set to 1 below give the coupling terms
            ' their fixed unit entries before the fitted pairs are written.
            mySolution.Vector(1) = MechanismList1.FrequencyList


            For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                mySolution(i, 6) = 1
                mySolution(i, 18) = 1
                mySolution(i, 16) = 1
                mySolution(i, 28) = 1
            Next i

            ' mySraw and mySdut are fields because function2_fvec reads them during each optimizer
            ' callback; they must be sized before minlmoptimize runs.
            ReDim mySraw(myNumberCouplingMeasurements - 1)
            ReDim mySdut(myNumberCouplingMeasurements - 1)
            For i As Integer = 0 To myNumberCouplingMeasurements - 1
                mySraw(i) = New ComplexMatrix(2, 2)
                mySdut(i) = New ComplexMatrix(2, 2)
            Next i


            ' Unit diagonals on SE12 and SE21 stay fixed; function2_fvec only overwrites their
            ' off-diagonal entries.
            mySE12.Element(1, 1) = toComplex(1, 0)
            mySE12.Element(2, 2) = toComplex(1, 0)
            mySE21.Element(1, 1) = toComplex(1, 0)
            mySE21.Element(2, 2) = toComplex(1, 0)
            'S11, S21, S22
            Dim number_unknowns_per_coupling As Integer = 8
            ' Dropping two unknowns makes SE12 reuse Beta(2..3) in function2_fvec instead of
            ' Beta(6..7).
            If (myPullDownSelection2 = 1) Then number_unknowns_per_coupling -= 2 'eliminate S12 in
            Dim Beta(number_unknowns_per_coupling - 1) As Double

            Dim number_functions As Integer = myNumberCouplingMeasurements * 2

            Dim epsg As Double = myStoppingConditions(0)
            Dim epsf As Double = myStoppingConditions(1)
            Dim epsx As Double = myStoppingConditions(2)
            Dim maxits As Integer = myStoppingConditions(3)


            Dim state As New minlmstate
            Dim report As New minlmreport


            ' Ratio of residual count to remaining degrees of freedom, e.g. 5 standards and 6
            ' unknowns: 10/(10-6) = 2.5.
            dof_factor = CDbl(2 * myNumberCouplingMeasurements) / CDbl(2 * myNumberCouplingMeasurements - number_unknowns_per_coupling)

            For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                For j As Integer = 0 To myNumberCouplingMeasurements - 1
                    ' Each standard's measured S-matrix for frequency row i becomes the raw
                    ' matrix; the target keeps its diagonals but has zero transmission, so the fit
                    ' drives coupled transmission to zero.
                    mySraw(j).Fill(mySPmeas(j).SMatrix(i))
                    mySdut(j).Fill(mySraw(j))
                    mySdut(j).Element(1, 2) = toComplex(0, 0)
                    mySdut(j).Element(2, 1) = toComplex(0, 0)
                    If Not MechanismList1.InitializeFlag Then
                        If Not IsNothing(ResidualYs) Then
                            ' The target's transmission is set to a scaled stored residual, both
                            ' off-diagonals equal.
                            mySdut(j).Element(1, 2) = myParameterValues(j) * Sqrt(dof_factor) * ResidualYs(j).Element(i, 1)
                            mySdut(j).Element(2, 1) = mySdut(j).Element(1, 2)
                        End If
                    End If
                Next j

                ' Beta is not reset between frequencies, so each row starts from the previous
                ' row's solution (zeros for the first); 0.001 is the finite-difference step.
                alglib.minlmcreatev(number_unknowns_per_coupling, number_functions, Beta, 0.001, state)
                alglib.minlmsetcond(state, epsg, epsf, epsx, maxits)
                alglib.minlmoptimize(state, AddressOf function2_fvec, Nothing, Nothing)
                alglib.minlmresults(state, Beta, report)

                ' Beta pairs are real/imaginary parts; each pair is written to two symmetric
                ' column pairs of the result.
                mySolution(i, 4) = Beta(0)
                mySolution(i, 5) = Beta(1)
                mySolution(i, 10) = Beta(0)
                mySolution(i, 11) = Beta(1)
                mySolution(i, 14) = Beta(2)
                mySolution(i, 15) = Beta(3)
                mySolution(i, 20) = Beta(2)
                mySolution(i, 21) = Beta(3)

                ' Selection -1 or 0 takes SE12 from Beta(6..7); otherwise the symmetric model
                ' repeats Beta(2..3).
                If myPullDownSelection2 <= 0 Then
                    mySolution(i, 8) = Beta(6)
                    mySolution(i, 9) = Beta(7)
                    mySolution(i, 26) = Beta(6)
                    mySolution(i, 27) = Beta(7)
                Else
                    mySolution(i, 8) = Beta(2)
                    mySolution(i, 9) = Beta(3)
                    mySolution(i, 26) = Beta(2)
                    mySolution(i, 27) = Beta(3)
                End If

                mySolution(i, 24) = Beta(4)
                mySolution(i, 25) = Beta(5)
                mySolution(i, 30) = Beta(4)
                mySolution(i, 31) = Beta(5)
            Next i
        End Sub


        ''' <summary>
        ''' Applies the fitted model as a second-tier calibration to each standard and keeps the
        ''' averaged corrected transmission as that standard's residual per frequency.
        ''' </summary>
        Private Sub CalculateResiduals(ByRef MechanismList1 As MechanismList, ByRef mySolution As RealMatrix, ByRef mySPmeas() As RealMatrix, ByRef ResidualYs() As ComplexMatrix)
            Dim MechanismListResiduals As New MechanismList(MechanismList1.FrequencyList, 1.0, 0.0, False)
            MechanismListResiduals.PreSolution = mySolution
            Dim CalKitResiduals As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")

            For j As Integer = 0 To myNumberCouplingMeasurements - 1
                CalKitResiduals.Fill(mySPmeas(j))
                ' The residual MechanismList carries mySolution as its PreSolution, which
                ' Calibrate uses to correct the standard.
                CalKitResiduals.Calibrate(MechanismListResiduals)

                ResidualYs(j) = New ComplexMatrix(mySolution.NRows, 1)

                For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                    ' In .s2p column order 4–5 and 6–7 are the real/imaginary parts of S21 and
                    ' S12; their mean is the residual.
                    ResidualYs(j).Element(i, 1) = 0.5 * (toComplex(CalKitResiduals.Element(i, 4), CalKitResiduals.Element(i, 5)) + toComplex(CalKitResiduals.Element(i, 6), CalKitResiduals.Element(i, 7)))
                Next i
            Next j
        End Sub

        ''' <summary>
        ''' Residual callback for minlm: Beta is the trial vector and DeltaS receives two values per
        ''' standard.
        ''' </summary>
        Public Sub function2_fvec(ByVal Beta As Double(), ByVal DeltaS As Double(), ByVal obj As Object)

            ' SE11 and SE22 get equal off-diagonals from one Beta pair each, so they carry only
            ' symmetric coupling.
            mySE11.Element(1, 2) = toComplex(Beta(0), Beta(1))
            mySE11.Element(2, 1) = toComplex(Beta(0), Beta(1))
            mySE21.Element(1, 2) = toComplex(Beta(2), Beta(3))
            mySE12.Element(2, 1) = toComplex(Beta(2), Beta(3))
            ' Full model fills SE12(1,2) and SE21(2,1) from Beta(6..7); otherwise they repeat
            ' Beta(2..3).
            If myPullDownSelection2 <= 0 Then
                mySE12.Element(1, 2) = toComplex(Beta(6), Beta(7))
                mySE21.Element(2, 1) = toComplex(Beta(6), Beta(7))
            Else
                mySE12.Element(1, 2) = toComplex(Beta(2), Beta(3))
                mySE21.Element(2, 1) = toComplex(Beta(2), Beta(3))
            End If

            mySE22.Element(1, 2) = toComplex(Beta(4), Beta(5))
            mySE22.Element(2, 1) = toComplex(Beta(4), Beta(5))

            Dim SparContinuedCoupled As New ComplexMatrix(2, 2)

            For i As Integer = 0 To myNumberCouplingMeasurements - 1

                ' Subtracting SE11 from the raw matrix and raising it to -1 is the first stage of
                ' removing the coupling network.
                SparContinuedCoupled = (mySraw(i) - mySE11) ^ -1

                ' The continued result minus the target is the mismatch; only its off-diagonal
                ' entries feed DeltaS.
                SparContinuedCoupled = ((mySE21 * SparContinuedCoupled * mySE12 + mySE22) ^ -1) - mySdut(i)

                ' Real and imaginary parts of the averaged transmission mismatch, at indices 2i
                ' and 2i+1, matching number_functions = 2 × standards.
                DeltaS(i * 2) = (SparContinuedCoupled.Element(1, 2).Re + SparContinuedCoupled.Element(2, 1).Re) / 2
                DeltaS(i * 2 + 1) = (SparContinuedCoupled.Element(1, 2).Im + SparContinuedCoupled.Element(2, 1).Im) / 2
            Next i
        End Sub

    End Class

    ''' <summary>
    ''' Needed because Clone copies the object by serializing it.
    ''' </summary>
    <Serializable()>
    Public Class Post_InternalCouplingModel_nominalRi
        Implements System.ICloneable

        ''' <summary>
        ''' Selection 1 picks weighted or unweighted residuals; selection 2 picks the model variant;
        ''' -1 means nothing chosen and is handled like 0.
        ''' </summary>
        Private myPullDownSelection1, myPullDownSelection2, myPullDownSelection3 As Integer
        Private myTextBoxContents As String
        Private myNumberCouplingMeasurements As Integer
        Private myFirstTime As Boolean
        Private myRealMatrix0 As RealMatrix
        ''' <summary>
        ''' Scratch coupling matrices shared between getRealMatrix and function2_fvec; their
        ''' diagonals are set once and only off-diagonals change per callback.
        ''' </summary>
        Private mySE11, mySE21, mySE12, mySE22 As ComplexMatrix
        Private myParameterValues As Double()
        ''' <summary>
        ''' ResidualYs holds one column of complex residuals per standard, filled on the initialize
        ''' pass and read on later passes.
        ''' </summary>
        Private ResidualYs, mySraw, mySdut As ComplexMatrix()
        Private myStoppingConditions() As Double
        Private myWeights() As Double
        ''' <summary>
        ''' Running sum of squared residual magnitudes, divided by the standard count before the
        ''' weights are computed.
        ''' </summary>
        Private RSS_residuals As Double

        ''' <summary>
        ''' Deep copy by binary-serializing the whole object to memory and reading it back, so every
        ''' field type must be serializable.
        ''' </summary>
        Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
            Dim stream As IO.MemoryStream = New IO.MemoryStream
            Dim formatter As New BinaryFormatter
            formatter.Serialize(stream, Me)
            stream.Seek(0, IO.SeekOrigin.Begin)
            Return CType(formatter.Deserialize(stream), Post_InternalCouplingModel_nominalRi)
        End Function


        ''' <summary>
        ''' Starts with no selections, no standards and identity-free 2×2 coupling matrices;
        ''' stopping conditions get four slots.
        ''' </summary>
        Public Sub New()
            myPullDownSelection1 = -1
            myPullDownSelection2 = -1
            myPullDownSelection3 = -1
            myTextBoxContents = ""
            myNumberCouplingMeasurements = 0
            myFirstTime = True
            mySE11 = New ComplexMatrix(2, 2)
            mySE21 = New ComplexMatrix(2, 2)
            mySE12 = New ComplexMatrix(2, 2)
            mySE22 = New ComplexMatrix(2, 2)
            ReDim myStoppingConditions(3)
            RSS_residuals = 0
        End Sub

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Corrected Measurments of Coupling Standards (.s2p)"
            End Get
        End Property


        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                ' One entry per pull-down list; none forces a reset when changed.
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' One residual parameter per coupling standard input.
        ''' </summary>
        Public ReadOnly Property NumberOfResidualParameters(ByVal NumberMultipleModelInput As Integer) As Integer
            Get
                Return NumberMultipleModelInput
            End Get
        End Property

        ''' <summary>
        ''' Copies the values; a non-empty array switches getRealMatrix into DUT mode, which indexes
        ''' it per standard, so it needs at least one entry per standard.
        ''' </summary>
        Public WriteOnly Property ResidualParameterValues() As Double()
            Set(ByVal value As Double())
                ReDim myParameterValues(value.Length - 1)
                For i As Integer = 0 To value.Length - 1
                    myParameterValues(i) = value(i)
                Next i
            End Set
        End Property

        ''' <summary>
        ''' Copies exactly four values in the order minlmsetcond takes them: gradient, function and
        ''' step tolerances, then the iteration limit; the array must hold at least four.
        ''' </summary>
        Public WriteOnly Property setStoppingConditions() As Double()
            Set(ByVal value As Double())
                For i As Integer = 0 To 3
                    myStoppingConditions(i) = value(i)
                Next i
            End Set
        End Property

        Public ReadOnly Property getNameList As String()
            Get
                Return Nothing
            End Get
        End Property


        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".s2p", ".meas", ".meas_archive", ".s4p"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2 'version from coupling model
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1 'no timelist
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Wu Bootstrap, Unweighted Residuals", "Wu Bootstrap, Weighted Residuals"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Solve full coupling model, cal and DUT terms", "Solve full symmetric coupling model (S14=S23)", "Full model, calibration terms only", "Symmetric model, calibration terms only", "Full model, third-tier DUT terms only", "Symmetric model, third-tier DUT terms only"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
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
                Return New String() {"This post processor creates a " & _
                                     "correlated second-tier VNA S-parameter 16-term interior-crosstalk calibration model to correct for coupling. This second-tier correction should be applied to DUT data corrected by the VNA Uncertainty Calculator.", _
                                     Nothing, _
                                     "The post processor also calculates uncertainty due to lack of fit to the coupling error model, and adds these uncertainties to other sources of uncertainty. The approach is based on C. F. J. Wu, Jackknife, Bootstrap and Other Resampling Methods in Regression Analysis, Dec. 1986, Section 7. An option is provided to implement weighting simialar to Wu's weighted residuals, but it is not clear that this is justified for non-uniform residuals in correlated problems such as this one.", _
                                     Nothing, _
                                     "Approximate error due to DUT coupling can be added as well, based on the assumption that the DUT and coupling standards have similar crosstalk behavior and deviations from the coupling model.", _
                                     Nothing, _
                                     "Default frequency list comes from the VNA S-parameter calibration model.", _
                                     Nothing, _
                                     "Written by Jordan Pike."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s4p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim s As String

                s = "VNA Coupling Correction."

                Return s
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
                ' One name more than the standard count: index 0 is the nominal result, then one
                ' residual name per standard, numbered from 1.
                Dim OutputNames(myNumberCouplingMeasurements) As String
                OutputNames(0) = "\Nominal"
                For i As Integer = 1 To myNumberCouplingMeasurements
                    OutputNames(i) = "\CouplingResidual" & i.ToString
                Next i
                Return OutputNames
            End Get
        End Property

        ''' <summary>
        ''' Returns the fitted coupling model as an object array; on the initialize pass it also
        ''' computes residuals and weights used by later calls.
        ''' </summary>
        Public Overloads Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()


            ' DUT mode is on only when residual parameter values were supplied and non-empty.
            Dim CalibrateForDUT As Boolean = False
            If Not IsNothing(myParameterValues) AndAlso myParameterValues.Length > 0 Then
                CalibrateForDUT = True
            End If


            'Initialize S-matrix results
            Dim Current1 As New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
            Current1.Vector(1) = MechanismList1.FrequencyList
            For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                Current1(i, 6) = 1
                Current1(i, 18) = 1
                Current1(i, 16) = 1
                Current1(i, 28) = 1
            Next i


            'load coupling models corrected by the VNA model and store in mySraw

            'see how many coupling standards
            myNumberCouplingMeasurements = MultipleModelInput.Length
            'check that there are enough coupling standards
            Select Case myPullDownSelection2
                ' Models with eight unknowns need at least 4 standards, or 6 in DUT mode; on
                ' failure the unit-initialized matrix is returned with FatalError set.
                Case -1, 0, 2, 4
                    'solve for S11, S22, S21  only
                    'for the symmetric model, be sure that S12=S21
                    If myNumberCouplingMeasurements < 4 Then
                        MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                        MechanismList1.FatalError = True
                        Return ToArray(Current1)
                    End If
                    If CalibrateForDUT And myNumberCouplingMeasurements < 6 Then
                        MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                        MechanismList1.FatalError = True
                        Return ToArray(Current1)
                    End If
                Case Else
                    'solve for S11, S22, S21, and S12
                    'for full symmetric model, solve for S11=S22, S21=S12 and S14=S23
                    If myNumberCouplingMeasurements < 3 Then
                        MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                        MechanismList1.FatalError = True
                        Return ToArray(Current1)
                    End If
                    If CalibrateForDUT And myNumberCouplingMeasurements < 5 Then
                        MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                        MechanismList1.FatalError = True
                        Return ToArray(Current1)
                    End If
            End Select

            ' Scale applied to injected residuals, e.g. 8 standards: sqrt(9) = 3 for full fits,
            ' sqrt(8) for DUT-only fits, 1 for calibration-only fits.
            Dim sqrt_dof As Double = 1
            Select Case myPullDownSelection2
                Case -1, 0, 1
                    sqrt_dof = Math.Sqrt(myNumberCouplingMeasurements + 1)
                Case 2, 3
                    sqrt_dof = 1
                Case 4, 5
                    sqrt_dof = Math.Sqrt(myNumberCouplingMeasurements)
            End Select


            ReDim mySraw(myNumberCouplingMeasurements - 1)
            ReDim mySdut(myNumberCouplingMeasurements - 1)

            'Read in corrected coupling models
            'Loop-over coupling standards
            Dim myRealMatrix(myNumberCouplingMeasurements - 1) As RealMatrix
            ' Each input supplies its corrected S-parameters for this MechanismList; rows are
            ' indexed by frequency below.
            For i As Integer = 0 To myNumberCouplingMeasurements - 1
                myRealMatrix(i) = CType(MultipleModelInput(i).getSParams(MechanismList1), RealMatrix)
                mySraw(i) = New ComplexMatrix(2, 2)
                mySdut(i) = New ComplexMatrix(2, 2)
            Next

            mySE12.Element(1, 1) = toComplex(1, 0)
            mySE12.Element(2, 2) = toComplex(1, 0)
            mySE21.Element(1, 1) = toComplex(1, 0)
            mySE21.Element(2, 2) = toComplex(1, 0)
            'S11, S21, S22
            Dim number_unknowns_per_coupling As Integer = 8
            ' Symmetric selections 1, 3 and 5 drop the separate SE12 pair, leaving six unknowns.
            If (myPullDownSelection2 = 1 Or myPullDownSelection2 = 3 Or myPullDownSelection2 = 5) Then number_unknowns_per_coupling -= 2 'eliminate S12 in
            Dim Beta(number_unknowns_per_coupling - 1) As Double


            ' Only the initialize pass allocates residual storage and zeroes weights; later passes
            ' must reuse them on the same instance.
            If MechanismList1.InitializeFlag Then
                ReDim ResidualYs(myNumberCouplingMeasurements - 1)
                ReDim myWeights(myNumberCouplingMeasurements - 1)
                For i As Integer = 0 To myNumberCouplingMeasurements - 1
                    ResidualYs(i) = New ComplexMatrix(Current1.NRows, 1)
                    myWeights(i) = 0.0
                Next i
            End If

            ' Two real equations per standard: real and imaginary parts of the averaged
            ' transmission mismatch.
            Dim number_functions As Integer = myNumberCouplingMeasurements * 2

            Dim epsg As Double = myStoppingConditions(0)
            Dim epsf As Double = myStoppingConditions(1)
            Dim epsx As Double = myStoppingConditions(2)
            Dim maxits As Integer = myStoppingConditions(3)


            Dim state As New minlmstate
            Dim report As New minlmreport

            Dim save_pointer As Integer = MechanismList1.Pointer

            'coupling models dont change with frequency (they are noise)
            save_pointer = -1

            ' With 6 standards and 8 unknowns: 12/(12-8) = 3.
            Dim dof_factor As Double = CDbl(2 * myNumberCouplingMeasurements) / CDbl(2 * myNumberCouplingMeasurements - number_unknowns_per_coupling)
            For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                For j As Integer = 0 To myNumberCouplingMeasurements - 1
                    ' Target keeps the measured diagonals but zeros transmission, so the fit
                    ' drives coupled transmission to zero.
                    mySraw(j).Fill(myRealMatrix(j).SMatrix(i))
                    mySdut(j).Fill(mySraw(j))
                    mySdut(j).Element(1, 2) = toComplex(0, 0)
                    mySdut(j).Element(2, 1) = toComplex(0, 0)
                    ' Residuals are injected only after initialization and in DUT mode; otherwise
                    ' the target transmission stays zero.
                    If Not MechanismList1.InitializeFlag And CalibrateForDUT Then
                        If MechanismList1.IsMonteCarloSimulation Then
                            If save_pointer < 0 Then 'case that we have not figured out the pointer
                                ' Monte Carlo runs also scale by the stored weight, e.g. sqrt_dof
                                ' 3, parameter 0.5, dof_factor 4, weight 1: residual × 3.
                                mySdut(j).Element(1, 2) = sqrt_dof * myParameterValues(j) * Sqrt(dof_factor) * myWeights(j) * ResidualYs(j).Element(i, 1)
                                mySdut(j).Element(2, 1) = mySdut(j).Element(1, 2)
                            ElseIf (save_pointer - 1) Mod myNumberCouplingMeasurements = j Then
                                ' Here only the standard matching the pointer is perturbed, scaled
                                ' up by the standard count.
                                mySdut(j).Element(1, 2) = myNumberCouplingMeasurements * sqrt_dof * myParameterValues(j) * Sqrt(dof_factor) * myWeights(j) * ResidualYs(j).Element(i, 1)
                                mySdut(j).Element(2, 1) = mySdut(j).Element(1, 2)
                            End If
                        Else
                            ' Outside Monte Carlo the injected residual is not weighted.
                            mySdut(j).Element(1, 2) = sqrt_dof * myParameterValues(j) * Sqrt(dof_factor) * ResidualYs(j).Element(i, 1)
                            mySdut(j).Element(2, 1) = mySdut(j).Element(1, 2)
                        End If
                    End If
                Next j


                ' Beta carries over between frequencies, so each row starts from the previous
                ' row's solution; 0.001 is the finite-difference step.
                alglib.minlmcreatev(number_unknowns_per_coupling, number_functions, Beta, 0.001, state)
                alglib.minlmsetcond(state, epsg, epsf, epsx, maxits)
                alglib.minlmoptimize(state, AddressOf function2_fvec, Nothing, Nothing)
                alglib.minlmresults(state, Beta, report)

                ' Each Beta pair (real, imaginary) is written to two symmetric column pairs of the
                ' 33-column result.
                Current1.Element(i, 4) = Beta(0)
                Current1.Element(i, 5) = Beta(1)
                Current1.Element(i, 10) = Beta(0)
                Current1.Element(i, 11) = Beta(1)
                Current1.Element(i, 14) = Beta(2)
                Current1.Element(i, 15) = Beta(3)
                Current1.Element(i, 20) = Beta(2)
                Current1.Element(i, 21) = Beta(3)

                ' Selection -1 or 0 writes the separate Beta(6..7) pair; symmetric variants repeat
                ' Beta(2..3).
                If myPullDownSelection2 <= 0 Then
                    Current1.Element(i, 8) = Beta(6)
                    Current1.Element(i, 9) = Beta(7)
                    Current1.Element(i, 26) = Beta(6)
                    Current1.Element(i, 27) = Beta(7)
                Else
                    Current1.Element(i, 8) = Beta(2)
                    Current1.Element(i, 9) = Beta(3)
                    Current1.Element(i, 26) = Beta(2)
                    Current1.Element(i, 27) = Beta(3)
                End If

                Current1.Element(i, 24) = Beta(4)
                Current1.Element(i, 25) = Beta(5)
                Current1.Element(i, 30) = Beta(4)
                Current1.Element(i, 31) = Beta(5)
            Next i

            'now all that we need is the residuals

            If MechanismList1.InitializeFlag Then
                ' A MechanismList whose PreSolution is the fitted model lets Calibrate apply it as
                ' a second-tier correction to each standard.
                Dim MechanismListResiduals As New MechanismList(MechanismList1.FrequencyList, 1.0, 0.0, False)
                MechanismListResiduals.PreSolution = Current1
                Dim CalKitResiduals As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")

                For j As Integer = 0 To myNumberCouplingMeasurements - 1
                    CalKitResiduals.Fill(myRealMatrix(j))
                    ' CalKitResiduals is refilled from each standard before calibrating, so one
                    ' buffer serves every standard.
                    CalKitResiduals.Calibrate(MechanismListResiduals)

                    For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                        ' Columns 4–5 and 6–7 are the two transmission terms in .s2p order; their
                        ' mean is the residual, and its squared magnitude adds to RSS_residuals.
                        ResidualYs(j).Element(i, 1) = 0.5 * (toComplex(CalKitResiduals.Element(i, 4), CalKitResiduals.Element(i, 5)) + toComplex(CalKitResiduals.Element(i, 6), CalKitResiduals.Element(i, 7)))
                        Dim residual As Complex_Number_Class.Complex = ResidualYs(j).Element(i, 1)
                        RSS_residuals += residual.Re * residual.Re + residual.Im * residual.Im
                    Next i
                Next j

                ' Turns the total into a mean per standard.
                RSS_residuals /= myNumberCouplingMeasurements
                'Wu's weighted residuals
                'for unweighted case, weights are set equal to one
                For j As Integer = 0 To myNumberCouplingMeasurements - 1
                    ' diag_hat first sums this standard's squared residual magnitudes over all
                    ' frequencies.
                    Dim diag_hat As Double = 0
                    For i As Integer = 1 To MechanismList1.FrequencyList.NRows
                        Dim residual As Complex_Number_Class.Complex = ResidualYs(j).Element(i, 1)
                        diag_hat += residual.Re * residual.Re + residual.Im * residual.Im
                    Next i
                    ' A standard with zero residual gets weight 1, avoiding division by zero.
                    If diag_hat = 0 Then
                        diag_hat = 1
                    Else
                        ' Weight is sqrt(mean sum ÷ own sum), e.g. mean 2 and own 0.5 gives 2, so
                        ' standards with small residuals are scaled up.
                        diag_hat = Sqrt(RSS_residuals / diag_hat)

                        ' Large weights are clipped: with 4 standards, mean 2 and own 0.001 gives
                        ' about 44.7, which exceeds 8 and becomes 4.
                        If diag_hat > 2 * myNumberCouplingMeasurements Then
                            diag_hat = myNumberCouplingMeasurements
                        End If

                    End If
                    myWeights(j) = diag_hat
                    ' Unweighted selection (0, or unset -1) overrides every weight with 1.
                    If myPullDownSelection1 <= 0 Then myWeights(j) = 1.0 'use unweighted residuals
                Next j
            End If

            Return ToArray(Current1)

        End Function

        ''' <summary>
        ''' Residual callback for minlm; Beta(0..1) sets SE11, Beta(2..3) SE21, Beta(4..5) SE22, and
        ''' SE12 depends on selection 2.
        ''' </summary>
        Public Sub function2_fvec(ByVal Beta As Double(), ByVal DeltaS As Double(), ByVal obj As Object)

            mySE11.Element(1, 2) = toComplex(Beta(0), Beta(1))
            mySE11.Element(2, 1) = toComplex(Beta(0), Beta(1))
            mySE21.Element(1, 2) = toComplex(Beta(2), Beta(3))
            mySE21.Element(2, 1) = toComplex(Beta(2), Beta(3))
            ' Selection -1 or 0 takes SE12 from Beta(4..5) and Beta(6..7); otherwise both
            ' off-diagonals repeat Beta(2..3).
            If myPullDownSelection2 <= 0 Then
                mySE12.Element(1, 2) = toComplex(Beta(4), Beta(5))
                mySE12.Element(2, 1) = toComplex(Beta(6), Beta(7))
            Else
                mySE12.Element(1, 2) = toComplex(Beta(2), Beta(3))
                mySE12.Element(2, 1) = toComplex(Beta(2), Beta(3))
            End If

            mySE22.Element(1, 2) = toComplex(Beta(4), Beta(5))
            mySE22.Element(2, 1) = toComplex(Beta(4), Beta(5))

            Dim SparContinuedCoupled As New ComplexMatrix(2, 2)

            For i As Integer = 0 To myNumberCouplingMeasurements - 1

                ' Subtracting SE11 from the raw matrix and raising it to -1 starts removing the
                ' coupling network from the measurement.
                SparContinuedCoupled = (mySraw(i) - mySE11) ^ -1

                ' The continued result minus the target gives the mismatch; only its off-diagonals
                ' are used below.
                SparContinuedCoupled = ((mySE21 * SparContinuedCoupled * mySE12 + mySE22) ^ -1) - mySdut(i)

                ' Averaging the two off-diagonals fills DeltaS at 2i and 2i+1, two entries per
                ' standard as minlmcreatev was told.
                DeltaS(i * 2) = (SparContinuedCoupled.Element(1, 2).Re + SparContinuedCoupled.Element(2, 1).Re) / 2
                DeltaS(i * 2 + 1) = (SparContinuedCoupled.Element(1, 2).Im + SparContinuedCoupled.Element(2, 1).Im) / 2
            Next i
        End Sub


    End Class

End Module
