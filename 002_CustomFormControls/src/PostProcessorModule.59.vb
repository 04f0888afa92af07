' Two post-processor classes that each fit complex error terms, one frequency at a time, from
' already-calibrated measurements and return the results as RealMatrix arrays through
' getRealMatrix. Post_PowerDirectComparisonGammaG solves one fixed 3x3 complex system built from
' six DUT files. Post_InternalCouplingModel_MultiPort builds a multiport coupling-correction
' model. Its setter properties store the pull-down selections and parameter values,
' FindCouplingTermIndices and InitializeFirstTime turn these into port counts, term index lists
' and flags, and getRealMatrix then fits the coupling terms (FindBeta) and corrects the DUTs.
' Selections must be set before the initializing pass, and residuals saved on that pass
' (ResidualYsNom) are reused by later passes on the same instance.
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.SequencingAndLooping
Imports Agilent.SA.UI.ScreenControlsIntegration
Imports Agilent.SA.Plot.XYPlot
Imports Agilent.SA.PostProcBaseClasses
Imports System.Math
Imports System.IO
Imports System.IO.StringReader

Imports Agilent.SA.Vsa.Measurement
Imports Agilent.SA.Vsa.Calibration
Imports CustomFormControls.MemberModule
Imports Agilent.SA.Vsa.BtsCommunication
Imports Agilent.SA.Vsa.DigitalDemod
Imports Agilent.SA.Vsa.FFTAnalysis
Imports Agilent.SA.Vsa.Measurement.MeasurementData
Imports Agilent.SA.Vsa.PerformPreMeasurement
Imports Agilent.SA.Vsa.SpecAn
Imports Agilent.SA.Vsa.TimeDemodulateCW
Imports Agilent.SA.Vsa.WaveformAnalysis
Imports System.Reflection
Imports System.Threading.Thread

Imports SpreadSheet_Word_Interaction
Imports Complex_Number_Class
Imports CustomFormControls.PostProcessorModule

Imports VNA_Uncertainty_Calculator

Imports System.Security.Cryptography
Imports NationalInstruments.UI.Resources
Imports alglibnet2
Imports NationalInstruments.UI
Imports OtherEquipment_Common
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Binary

Imports SerializationOppen = CustomFormControls.PostProcessorModule

Imports Ivi.Visa.Interop


Partial Public Module PostProcessorModule
    Partial Public Class Post_PowerDirectComparisonGammaG

        ''' <summary>
        ''' Solves three complex unknowns per frequency from six DUT inputs and returns a one-port
        ''' result holding only the first unknown. MechValues needs at least six entries, each with
        ''' as many rows as the frequency list and the columns read below. MultipleModelInput is not
        ''' read.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            ' Entry k holds the matrix parsed from input k; values are read from it as
            ' real/imaginary column pairs.
            Dim DUTMatrices(5) As RealMatrix

            ' get DUT 1
            DUTMatrices(0) = MechValues(0).getSParams(MechanismList1)
            ' get dut 2
            DUTMatrices(1) = MechValues(1).getSParams(MechanismList1)
            ' get dut 3
            DUTMatrices(2) = MechValues(2).getSParams(MechanismList1)
            ' get dut 4
            DUTMatrices(3) = MechValues(3).getSParams(MechanismList1)
            ' get dut 5
            DUTMatrices(4) = MechValues(4).getSParams(MechanismList1)
            ' get dut 6
            DUTMatrices(5) = MechValues(5).getSParams(MechanismList1)

            ' The result is a one-element array of three-column matrices: the column copied from
            ' DUT 1, then a real part, then an imaginary part.
            Dim Results As Object() = New Object(0) {}
            Results(0) = New RealMatrix(DUTMatrices(0).NRows, 3, ".s1p")

            ' Column 1 of DUT 1 is copied unchanged, so result rows line up with the input rows.
            Results(0).Vector(1) = DUTMatrices(0).Vector(1)

            Dim s11, s12, s13, s21, s22, s23, s31, s32, s33, s43, s44, S414i As Complex
            Dim TotCorrMat, TotCorrMat2 As ComplexMatrix
            Dim Phys, Errs As ComplexMatrix
            TotCorrMat = New ComplexMatrix(3, 3)
            TotCorrMat2 = New ComplexMatrix(3, 3)
            Phys = New ComplexMatrix(3, 1)
            Errs = New ComplexMatrix(3, 1)

            ' Each iteration is independent, and row n of every DUT matrix must describe the same
            ' frequency point.
            For n As Integer = 1 To MechanismList1.FrequencyList.NRows
                ' Inputs 1-3 supply columns 4-5 and 8-9, and inputs 4-6 supply columns 2-3. Row i
                ' of the system pairs input i with input i+3.
                s11 = modComplexFunctions.toComplex(DUTMatrices(0).Element(n, 4), DUTMatrices(0).Element(n, 5))
                s21 = modComplexFunctions.toComplex(DUTMatrices(1).Element(n, 4), DUTMatrices(1).Element(n, 5))
                s31 = modComplexFunctions.toComplex(DUTMatrices(2).Element(n, 4), DUTMatrices(2).Element(n, 5))
                s12 = modComplexFunctions.toComplex(DUTMatrices(0).Element(n, 8), DUTMatrices(0).Element(n, 9))
                s22 = modComplexFunctions.toComplex(DUTMatrices(1).Element(n, 8), DUTMatrices(1).Element(n, 9))
                s32 = modComplexFunctions.toComplex(DUTMatrices(2).Element(n, 8), DUTMatrices(2).Element(n, 9))
                s13 = modComplexFunctions.toComplex(DUTMatrices(3).Element(n, 2), DUTMatrices(3).Element(n, 3))
                s23 = modComplexFunctions.toComplex(DUTMatrices(4).Element(n, 2), DUTMatrices(4).Element(n, 3))
                s33 = modComplexFunctions.toComplex(DUTMatrices(5).Element(n, 2), DUTMatrices(5).Element(n, 3))
                ' The right-hand side b is the column-4/5 value of DUTs 1-3.
                Phys.Element(1, 1) = s11
                Phys.Element(2, 1) = s21
                Phys.Element(3, 1) = s31
                ' Row i of A is [s_i3*s_i1, -s_i3*s_i2, s_i2], so each row states s_i1 =
                ' s_i3*s_i1*x1 - s_i3*s_i2*x2 + s_i2*x3 for the unknowns x = (S414i, s43, s44).
                TotCorrMat.Element(1, 1) = s13 * s11
                TotCorrMat.Element(2, 1) = s23 * s21
                TotCorrMat.Element(3, 1) = s33 * s31
                TotCorrMat.Element(1, 2) = -s13 * s12
                TotCorrMat.Element(2, 2) = -s23 * s22
                TotCorrMat.Element(3, 2) = -s33 * s32
                TotCorrMat.Element(1, 3) = s12
                TotCorrMat.Element(2, 3) = s22
                TotCorrMat.Element(3, 3) = s32
                ' Conjugate transpose A^H for the normal equations.
                TotCorrMat2 = modComplexFunctions.ConjTranspose(TotCorrMat)
                ' The least-squares form x = (A^H A)^-1 A^H b. With three equations and three
                ' unknowns it equals A^-1 b whenever A is invertible.
                Errs = (TotCorrMat2 * TotCorrMat) ^ -1 * (TotCorrMat2 * Phys)
                ' Only x1 reaches the result columns.
                S414i = Errs.Element(1, 1)
                s43 = Errs.Element(2, 1)
                s44 = Errs.Element(3, 1)
                ' Row n gets the real part in column 2 and the imaginary part in column 3.
                Results(0)(n, 2) = S414i.Re
                Results(0)(n, 3) = S414i.Im
            Next
            Return Results
        End Function
    End Class

    <Serializable()> _
        Partial Public Class Post_InternalCouplingModel_MultiPort
        Implements System.ICloneable

        ''' <summary>
        ''' Pull-down 1 index, copied into myNumberDUTs, so 0 to 5 DUTs are corrected. It stays -1
        ''' until setPullDownSelections runs.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1 'not used anymore - but keep in case reverting to previous version
        ''' <summary>
        ''' Pull-down 3 index. FindCouplingTermIndices maps it to NPorts = index + 2.
        ''' </summary>
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""
        ''' <summary>
        ''' Taken from MultipleModelInput.Length during initialization. It sizes every
        ''' per-measurement array in getRealMatrix.
        ''' </summary>
        Dim myNumberSParamCouplingMeasurements As Integer = 0
        Dim myNumberDUTs As Integer = 0
        Dim myFirstTime As Boolean = True

        Dim myRealMatrix0 As RealMatrix
        ''' <summary>
        ''' A non-empty array here turns residual uncertainty on in InitializeFirstTime.
        ''' </summary>
        Dim myParameterValues() As Double
        ''' <summary>
        ''' Residuals computed on the initializing pass and reused by later non-Monte-Carlo passes
        ''' and by the nominal-mean Monte Carlo branch.
        ''' </summary>
        Dim ResidualYsNom() As ComplexMatrix
        Dim mySraw() As ComplexMatrix
        Dim mySdut() As ComplexMatrix
        ''' <summary>
        ''' setStoppingConditions fills exactly these four slots.
        ''' </summary>
        Dim myStoppingConditions(3) As Double

        Dim RSS_residuals As Double = 0
        ''' <summary>
        ''' Selects the residual-aware branches of getRealMatrix.
        ''' </summary>
        Dim AddResidualUncert As Boolean = False
        Dim dof_factor As Double = 0

        ''' <summary>
        ''' NSParCouplingTerms counts port pairs. NCalibrationCouplingTerms counts kept index pairs
        ''' over the 2*NPorts error-model indices. FindCouplingTermIndices rebuilds both.
        ''' </summary>
        Dim NCalibrationCouplingTerms, NSParCouplingTerms As Integer
        ''' <summary>
        ''' One-based index pairs. Each rebuild resizes these arrays to exactly the matching term
        ''' count.
        ''' </summary>
        Dim CalibrationP1(0) As Integer
        Dim CalibrationP2(0) As Integer
        Dim SParamsP1(0) As Integer
        Dim SParamsP2(0) As Integer
        Dim NPorts As Integer = 0
        Dim mySdutStore() As RealMatrix

        ''' <summary>
        ''' Deep copy by a binary serialization round trip, so every field type, including the
        ''' RealMatrix and ComplexMatrix arrays, must be serializable.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim CloneStream As New MemoryStream()
            Dim Formatter As New BinaryFormatter()
            Formatter.Serialize(CloneStream, Me)
            ' Rewinds the stream so Deserialize reads from its start.
            CloneStream.Seek(0, SeekOrigin.Begin)
            Return CType(Formatter.Deserialize(CloneStream), Post_InternalCouplingModel_MultiPort)
        End Function

        ''' <summary>
        ''' Constant True. getRealMatrix reads all coupling measurements from MultipleModelInput in
        ''' one call.
        ''' </summary>
        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return True
            End Get
        End Property

        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Calibrated (But Not Coupling-Corrected) Measurments of Coupling Standards (.snp)"
            End Get
        End Property

        ''' <summary>
        ''' One entry per pull-down list, all three False.
        ''' </summary>
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Dim CustomBoolArray(2) As Boolean
                CustomBoolArray(0) = False
                CustomBoolArray(1) = False
                CustomBoolArray(2) = False
                Return CustomBoolArray
            End Get
        End Property
        ''' <summary>
        ''' Each complex equation counts as two real degrees of freedom. For example, with 2 ports
        ''' (1 S-parameter term, 4 calibration terms) and 5 measurements the result is 2*(5*1-4) =
        ''' 2. It uses term counts from the last FindCouplingTermIndices call.
        ''' </summary>
        ReadOnly Property NumberOfDegreesOfFreedom(ByVal NumberMultipleModelInput As Integer) As Integer
            Get
                Return 2 * (NumberMultipleModelInput * NSParCouplingTerms - NCalibrationCouplingTerms)
            End Get
        End Property
        ''' <summary>
        ''' Refreshes NPorts and the term counts from the current selections as a side effect, then
        ''' returns one residual parameter per coupling measurement.
        ''' </summary>
        ReadOnly Property NumberOfResidualParameters(ByVal NumberMultipleModelInput As Integer) As Integer
            Get
                FindCouplingTermIndices()
                Return NumberMultipleModelInput
            End Get
        End Property
        ''' <summary>
        ''' Copies element by element, so later edits to the caller's array do not change
        ''' myParameterValues.
        ''' </summary>
        WriteOnly Property ResidualParameterValues() As Double()
            Set(ByVal value() As Double)
                ReDim myParameterValues(0 To (value.Length - 1))
                For n = 0 To value.Length - 1
                    myParameterValues(n) = value(n)
                Next
            End Set
        End Property
        ''' <summary>
        ''' Reads indexes 0-3, so a shorter array throws IndexOutOfRangeException.
        ''' </summary>
        WriteOnly Property setStoppingConditions() As Double()
            Set(ByVal AvoidSatisfyingHigherOrderStats As Double())
                For n As Integer = 0 To 3
                    myStoppingConditions(n) = AvoidSatisfyingHigherOrderStats(n)
                Next
            End Set
        End Property
        ReadOnly Property getNameList() As String()
            Get
                ' Five names, matching the five DUT slots that pull-down 1 can select.
                Return New String() {"Calibrated (but not coupling-corrected) DUT 1 (.snp, .wnp)", "Calibrated (but not coupling-corrected) DUT 2 (.snp, .wnp)", "Calibrated (but not coupling-corrected) DUT 3 (.snp, .wnp)", "Calibrated (but not coupling-corrected) DUT 4 (.snp, .wnp)", "Calibrated (but not coupling-corrected) DUT 5 (.snp, .wnp)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".s2p", ".meas", ".meas_archive", ".s4p", ".w2p", ".s3p", ".w3p", ".w4p", ".s6p", ".s8p"}
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2 'only copy the frequency list to the results
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ReadOnly Property getPullDownList1() As String()
            Get
                ' The index equals the number of DUTs to correct; InitializeFirstTime copies it
                ' directly.
                Dim PullDownList(5) As String
                PullDownList(0) = "Only solve calibration problem"
                PullDownList(1) = "Solve calibration problem, correct DUT1"
                PullDownList(2) = "Solve calibration problem, correct DUT1-DUT2"
                PullDownList(3) = "Solve calibration problem, correct DUT1-DUT3"
                PullDownList(4) = "Solve calibration problem, correct DUT1-DUT4"
                PullDownList(5) = "Solve calibration problem, correct DUT1-DUT5"
                Return PullDownList
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Dim getPullDownList(2) As String
                getPullDownList(0) = "Set coupling-artifact transmission definitions to 0"
                getPullDownList(1) = "Use conditions to set coupling-artifact transmission definitions"
                getPullDownList(2) = "Use conditions to set coupling-artifact transmission and reflection definitions"
                Return getPullDownList
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                ' Index + 2 gives the port count: 0 gives 2, 1 gives 3, and 2 gives 4.
                Dim getPullDownList(2) As String
                getPullDownList(0) = "Two-port calibration"
                getPullDownList(1) = "Three-port calibration"
                getPullDownList(2) = "Four-port calibration"
                Return getPullDownList
            End Get
        End Property
        ''' <summary>
        ''' Expects at least three entries, in pull-down order.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value() As Integer)
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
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
        ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor creates a correlated second-tier VNA S-parameter multiport interior-crosstalk calibration model to correct for coupling. This second-tier correction should be applied to multiport DUT data corrected by the VNA Uncertainty Calculator.", _
                                     Nothing, _
                                     "The post processor also calculates uncertainty due to lack of fit to the coupling error model, and adds these uncertainties to other sources of uncertainty. ", _
                                     Nothing, _
                                     "The approach is based on C. F. J. Wu, Jackknife, Bootstrap and Other Resampling Methods in Regression Analysis, Dec. 1986, Section 7. ", _
                                     Nothing, _
                                     "Default frequency list comes from the VNA S-parameter calibration model. Coupling-standard definitions can be defined by adding a condition titled 'Definition' to a .meas file.", _
                                     Nothing, _
                                     "Written by Morgan Hale."}
            End Get

        End Property
        ''' <summary>
        ''' Covers 2*NPorts ports; for example, NPorts = 3 gives ".s6p". NPorts stays 0, giving
        ''' ".s0p", until FindCouplingTermIndices has run.
        ''' </summary>
        ReadOnly Property getResultExtension() As String

            Get
                Return ".s" & (2 * NPorts).ToString & "p"
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Dim result As String
                result = "Multiport VNA Coupling Correction."
                Return result
            End Get
        End Property

        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property

        ReadOnly Property GetOutputNames() As String()
            Get
                ' Upper bound is the larger of myNumberSParamCouplingMeasurements and myNumberDUTs,
                ' so the array has that count plus one slots. Slot 0 names the coupling model, slots
                ' 1..myNumberDUTs name the corrected DUTs, and any other slots stay Nothing.
                Dim ReturnArray(Max(myNumberSParamCouplingMeasurements, myNumberDUTs)) As String
                ReturnArray(0) = "\CouplingCorrection"
                ' A selection of -1 (not yet set) skips the loop just as zero does, leaving only
                ' slot 0 named.
                If myNumberDUTs > 0 Then
                    For n = 1 To myNumberDUTs
                        ReturnArray(n) = "\CorrectedDUT" & n.ToString
                    Next
                End If
                Return ReturnArray
            End Get
        End Property

        ''' <summary>
        ''' Per-pass entry point. It runs optional first-time setup, loads the coupling-standard
        ''' definitions and reads the coupling measurements. It then fits the coupling terms into
        ''' CouplingModel and corrects the DUTs. The pass flags on MechanismList1 choose which
        ''' residuals, if any, enter the fit and the correction.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            ' Runs only on the initializing pass; later passes rely on the counts and flags set
            ' there.
            If MechanismList1.InitializeFlag Then
                InitializeFirstTime(MechValues, MechanismList1, MultipleModelInput)
                If MechanismList1.FatalError Then
                    ' On any setup failure the result is a 1x1 placeholder.
                    Return ToArray(New RealMatrix(1, 1, ""))
                End If
            End If

            If Not InitializeSdutDefinitionsFromConditions(MechanismList1, MultipleModelInput) Then
                Return ToArray(New RealMatrix(1, 1, ""))
            End If

            ' Measurement k comes from MultipleModelInput(k), in input order.
            Dim CouplingMeasurements(myNumberSParamCouplingMeasurements - 1) As RealMatrix
            For n = 0 To myNumberSParamCouplingMeasurements - 1
                CouplingMeasurements(n) = MultipleModelInput(n).getSParams(MechanismList1)
            Next

            ' One column plus a real/imaginary pair for each element of a (2*NPorts)-square
            ' matrix. For 2 ports that is 1 + 2*16 = 33 columns in an .s4p matrix.
            Dim CouplingModel As New RealMatrix(MechanismList1.FrequencyList.NRows, 1 + 2 * (2 * NPorts) * (2 * NPorts), ".s" & (2 * NPorts).ToString & "p")

            ' Without residual uncertainty, every pass is a single fit with no residual term.
            If Not AddResidualUncert Then
                FindBeta(MechanismList1, CouplingModel, CouplingMeasurements, Nothing)
                Return CalibrateDUTs(CouplingModel, MechanismList1, MechValues, Nothing)
            ElseIf MechanismList1.InitializeFlag Then
                FindBeta(MechanismList1, CouplingModel, CouplingMeasurements, Nothing)
                ReDim ResidualYsNom(myNumberSParamCouplingMeasurements - 1)
                CalculateResiduals(MechanismList1, CouplingModel, CouplingMeasurements, ResidualYsNom)
                Return CalibrateDUTs(CouplingModel, MechanismList1, MechValues, Nothing)
            ElseIf MechanismList1.IsMonteCarloSimulation Then
                ' Monte Carlo using the nominal mean reuses the residuals saved on the
                ' initializing pass.
                If MechanismList1.UseNominalResidualYsMean Then
                    FindBeta(MechanismList1, CouplingModel, CouplingMeasurements, ResidualYsNom)
                    Return CalibrateDUTs(CouplingModel, MechanismList1, MechValues, ResidualYsNom)
                End If
                ' Per-trial residuals: fit without residuals, compute this trial's residuals, then
                ' refit and correct with them.
                If Not MechanismList1.UseResidualYsMean And Not MechanismList1.CalculateResidualYsMean Then
                    FindBeta(MechanismList1, CouplingModel, CouplingMeasurements, Nothing)
                    Dim ResidualYs(myNumberSParamCouplingMeasurements - 1) As ComplexMatrix
                    CalculateResiduals(MechanismList1, CouplingModel, CouplingMeasurements, ResidualYs)
                    FindBeta(MechanismList1, CouplingModel, CouplingMeasurements, ResidualYs)
                    Return CalibrateDUTs(CouplingModel, MechanismList1, MechValues, ResidualYs)
                End If
                ' Fits without residuals and publishes this trial's residuals to
                ' MechanismList1.ResidualYsMean for other trials. The DUTs are corrected without
                ' residuals.
                If MechanismList1.CalculateResidualYsMean Then
                    FindBeta(MechanismList1, CouplingModel, CouplingMeasurements, Nothing)
                    Dim ResidualYsMean(myNumberSParamCouplingMeasurements - 1) As ComplexMatrix
                    CalculateResiduals(MechanismList1, CouplingModel, CouplingMeasurements, ResidualYsMean)
                    MechanismList1.ResidualYsMean = ResidualYsMean
                    Return CalibrateDUTs(CouplingModel, MechanismList1, MechValues, Nothing)
                End If
                ' Fills a local array via CopyResidualYsMean and uses it for both the fit and the
                ' DUT correction.
                If MechanismList1.UseResidualYsMean Then
                    Dim ResidualYsMeanCopy(myNumberSParamCouplingMeasurements - 1) As ComplexMatrix
                    MechanismList1.CopyResidualYsMean(ResidualYsMeanCopy)
                    FindBeta(MechanismList1, CouplingModel, CouplingMeasurements, ResidualYsMeanCopy)
                    Return CalibrateDUTs(CouplingModel, MechanismList1, MechValues, ResidualYsMeanCopy)
                End If
            Else
                ' A pass that is neither initializing nor Monte Carlo reuses ResidualYsNom, so an
                ' initializing pass must have filled it first.
                FindBeta(MechanismList1, CouplingModel, CouplingMeasurements, ResidualYsNom)
                Return CalibrateDUTs(CouplingModel, MechanismList1, MechValues, ResidualYsNom)
            End If

            ' The three checks above cover every combination of UseResidualYsMean and
            ' CalculateResidualYsMean, so the Monte Carlo branch returns before reaching this
            ' message.
            MsgBox("CustomFormControls:Post_InternalCouplingModel_MultiPort:getRealMatrix - Did not hit expected return.", MsgBoxStyle.OkOnly)
            Return ToArray(CouplingModel)
        End Function

        ''' <summary>
        ''' Validates the inputs and derives counts. It leaves at the first undefined DUT with
        ''' FatalError set, so the term-count checks are then skipped.
        ''' </summary>
        Private Sub InitializeFirstTime(ByRef MechValues() As Object, ByRef MechanismList1 As MechanismList, ByRef MultipleModelInput() As Object)

            ' Residual uncertainty turns on only when a non-empty parameter array has been set.
            If IsNothing(myParameterValues) = False Then
                If myParameterValues.Length > 0 Then
                    AddResidualUncert = True
                End If
            End If

            myNumberDUTs = myPullDownSelection1
            'check get duts

            If myNumberDUTs > 0 Then
                ' The DUTs must fill the first myNumberDUTs slots with no gaps.
                For n = 0 To myNumberDUTs - 1
                    If IsNothing(MechValues(n)) Then
                        MechanismList1.ErrorReport = "First " & myNumberDUTs.ToString & " DUTs not all defined!"
                        MechanismList1.FatalError = True
                        Exit Sub
                    End If
                Next
            End If

            ' Must run before the checks below, which use its term counts.
            FindCouplingTermIndices()
            myNumberSParamCouplingMeasurements = MultipleModelInput.Length

            ' Each measurement gives NSParCouplingTerms complex equations for
            ' NCalibrationCouplingTerms unknowns. With 2 ports that is 1 equation each for 4
            ' unknowns, so at least 4 measurements are needed.
            If (myNumberSParamCouplingMeasurements * NSParCouplingTerms) < NCalibrationCouplingTerms Then
                MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                MechanismList1.FatalError = True
            End If

            ' Residual estimation needs two spare equations. With 2 ports that means 6
            ' measurements. With 3 ports (3 equations each, 12 unknowns), 4 measurements suffice
            ' without residuals and 5 with them, since 15 >= 14.
            If AddResidualUncert And myNumberSParamCouplingMeasurements * NSParCouplingTerms < NCalibrationCouplingTerms + 2 Then
                MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                MechanismList1.FatalError = True
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the port count and both index lists from pull-down 3. Repeated calls are
        ''' harmless because both counters restart at zero.
        ''' </summary>
        Private Sub FindCouplingTermIndices()
            ' An index of -1 would give 1 here; the next line forces 2.
            NPorts = myPullDownSelection3 + 2
            If myPullDownSelection3 < 0 Then NPorts = 2


            ' Lists each port pair n<m, NPorts*(NPorts-1)/2 in all. For example, 3 ports give
            ' (1,2), (1,3) and (2,3).
            NSParCouplingTerms = 0
            For n = 1 To NPorts - 1
                For m = n + 1 To NPorts
                    ' Grows by one element per term. The first ReDim Preserve also trims any
                    ' earlier, longer array, so the final length equals the count.
                    ReDim Preserve SParamsP1(0 To NSParCouplingTerms), SParamsP2(0 To NSParCouplingTerms)
                    SParamsP1(NSParCouplingTerms) = n
                    SParamsP2(NSParCouplingTerms) = m
                    NSParCouplingTerms += 1
                Next
            Next

            ' Keeps pairs n<m over 1..2*NPorts except those exactly NPorts apart, C(2N,2)-N terms
            ' in all. For 2 ports: (1,2), (1,4), (2,3), (3,4) = 4 terms. 3 ports give 12 terms and
            ' 4 ports give 24.
            NCalibrationCouplingTerms = 0
            For n = 1 To 2 * NPorts - 1
                For m = n + 1 To 2 * NPorts
                    Dim FindIt As Boolean = True 'find forward transmission terms
                    ' Because m > n, this test never holds; only the following line drops pairs.
                    If n = m + NPorts Then FindIt = False 'exlude reverse trans
                    If m = n + NPorts Then FindIt = False
                    If FindIt Then
                        ReDim Preserve CalibrationP1(0 To NCalibrationCouplingTerms), CalibrationP2(0 To NCalibrationCouplingTerms)
                        CalibrationP1(NCalibrationCouplingTerms) = n
                        CalibrationP2(NCalibrationCouplingTerms) = m
                        NCalibrationCouplingTerms += 1
                    End If
                Next
            Next
        End Sub
    End Class
End Module
