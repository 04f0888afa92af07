Option Strict Off
Option Explicit On

Imports Complex_Number_Class
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

Partial Public Module PostProcessorModule
      Partial Public Class Post_FitMeasuredDataBetter
        Implements System.ICloneable
        ''' <summary>
        ''' Residual function for the least-squares solver. x holds the scaled free parameters, and
        ''' fi receives model minus target for each frequency row from mMin to mMax. fi must hold
        ''' (mMax - mMin + 1) × k entries, where k is 4, 2, 2, 8, 4, 2, 2 for selections 0 to 6; for
        ''' example, rows 1 to 3 with selection 3 need 24 entries.
        ''' </summary>
        Sub function2_fvec(ByVal x() As Double, ByVal fi() As Double, ByVal obj As Object)
            ' Both counters start at -1 so that the first increment writes element 0.
            Dim Index As Integer = -1
            Dim JacobianIndex As Integer = -1
            ' Every entry starts False so that mechanisms not allowed to vary keep their values;
            ' only flagged ones take a value from x.
            Dim ForceNewValue(myAllowForceNewValues.Count - 1) As Boolean
            Dim myRealMatrix As RealMatrix
            For i = 0 To myAllowForceNewValues.Count - 1
                ForceNewValue(i) = False
                If myAllowForceNewValues(i) Then
                    JacobianIndex += 1
                    ' x is in scaled units: x = 2 with a scale of 0.001 gives a new value of
                    ' 0.002. x and myScales are indexed by free-parameter count, not by mechanism
                    ' index.
                    myMechanismListModel.NewValue(i) = x(JacobianIndex) * myScales(JacobianIndex)
                    ForceNewValue(i) = True
                End If
            Next

            ' Assigned after the loop, as one whole array.
            myMechanismListModel.ForceNewValue = ForceNewValue

            Dim myFrequencyList As RealMatrix = myMechanismListModel.FrequencyList
            myRealMatrix = New RealMatrix(myFrequencyList.NRows, 9, "")
            ' myModel is declared As Object, so getSParams is bound at run time under Option
            ' Strict Off.
            myRealMatrix = myModel.getSParams(myMechanismListModel)
            ' The order of entries in fi must not change between calls, since the solver compares
            ' fi across evaluations.
            For iFrequency = mMin To mMax
                Dim jParameter As Integer
                Select Case myPullDownSelection1
                    Case 0 'correct S11(2,2) and S12(3,3) only
                        jParameter = 2 'S11(2,2).re
                        Index = Index + 1
                        ' Each entry is model minus target in the same column of myRealMatrix0. A
                        ' selection outside 0 to 6 writes nothing for that row.
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 3 'S11(2,2).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 8 'S12(3,3).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 9 'S12(3,3).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                    Case 1 'correct S11(2,2).re and S11(2,2).im only
                        jParameter = 2 'S11(2,2).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 3 'S11(2,2).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                    Case 2 'correct S12(3,3).re and S12(3,3).im only
                        jParameter = 8 'S12(3,3).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 9 'S12(3,3).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                    Case 3 'correct both S11 and S12
                        jParameter = 2 'S11(2,2).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 3 'S11(2,2).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 8 'S12(3,3).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 9 'S12(3,3).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 4 'S22(3,3).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 5 'S22(3,3).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 6 'S21(2,2).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 7 'S21(2,2).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                    Case 4 'correct S22(3,3) and S21(2,2)
                        jParameter = 4 'S22(3,3).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 5 'S22(3,3).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 6 'S21(2,2).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 7 'S21(2,2).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                    Case 5 'correct S22(3,3) only
                        jParameter = 4 'S22(3,3).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 5 'S22(3,3).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                    Case 6 'correct S21(2,2) only
                        jParameter = 6 'S21(2,2).re
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                        jParameter = 7 'S21(2,2).im
                        Index = Index + 1
                        fi(Index) = myRealMatrix.Element(iFrequency, jParameter) - myRealMatrix0.Element(iFrequency, jParameter)
                End Select
            Next

        End Sub
    End Class

    <Serializable()> _
  Partial Public Class Post_InternalCouplingModel
        Implements System.ICloneable

        ''' <summary>
        ''' Deep copy through a binary serialization round trip. Every field type must be
        ''' serializable, or Serialize throws.
        ''' </summary>
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim ms As New MemoryStream()
            Dim bf As New BinaryFormatter()
            bf.Serialize(ms, Me)
            ' Rewind so that Deserialize reads from the start of what was just written.
            ms.Seek(0, SeekOrigin.Begin)
            Return CType(bf.Deserialize(ms), Post_InternalCouplingModel)
        End Function
        ''' <summary>
        ''' -1 marks that no selection has been made yet.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myNumberCouplingMeasurements As Integer = 0
        Private myNumberDUTs As Integer = 0
        Private myFirstTime As Boolean = True
        Private myRealMatrix0 As RealMatrix 'to hold uncertainty on coupling standards
        Private mySE11 As New ComplexMatrix(2, 2)
        Private mySE21 As New ComplexMatrix(2, 2)
        Private mySE12 As New ComplexMatrix(2, 2)
        Private mySE22 As New ComplexMatrix(2, 2)
        Private myParameterValues() As Double
        Private ResidualYsNom() As ComplexMatrix 'residual Y values for first (nominal) solution
        Private mySraw() As ComplexMatrix, mySdut() As ComplexMatrix
        Private myStoppingConditions(3) As Double
        Private RSS_residuals As Double = 0
        Private AddResidualUncert As Boolean = False
        Private dof_factor As Double = 0
        Private NPorts As Integer = 0
        Private NCouplingTerms As Integer = 0

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                getAllMultipleMeasurementsAtOnce = True
            End Get
        End Property


        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                getMultipleMeasurements = "Calibrated (But Not Coupling-Corrected) Measurments of Coupling Standards (.s2p)"
            End Get
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                getResetOnPullDownSelect = New Boolean() {False, False, False}
            End Get
        End Property

        Default Public ReadOnly Property NumberOfDegreesOfFreedom(ByVal NumberMultipleModelInput As Integer) As Integer
            Get
                ' For example, 6 measurements with 4 coupling terms give 2 × (6 - 4) = 4. Fewer
                ' measurements than coupling terms give a negative count.
                Return 2 * (NumberMultipleModelInput - Me.NCouplingTerms)
            End Get
        End Property
        Public ReadOnly Property NumberOfResidualParameters(ByVal NumberMultipleModelInput As Integer) As Integer
            Get
                ' This getter has a side effect: it refreshes NCouplingTerms from the current
                ' pull-down 2 selection, so call it after setPullDownSelections.
                Call FindCouplingTermIndices()
                Return NumberMultipleModelInput
            End Get
        End Property

        Public WriteOnly Property ResidualParameterValues() As Double()

            Set(ByVal value_() As Double)
                ' Copies the values, so later changes to the caller's array do not affect this
                ' object. A Nothing value throws at value_.Length.
                ReDim myParameterValues(value_.Length - 1)
                For i = 0 To value_.Length - 1
                    myParameterValues(i) = value_(i)
                Next i
            End Set
        End Property

        Public WriteOnly Property setStoppingConditions() As Double()

            Set(ByVal value_() As Double)
                ' Needs at least 4 entries; any further ones are ignored.
                For i = 0 To 3
                    myStoppingConditions(i) = value_(i)
                Next i
            End Set
        End Property

        Public ReadOnly Property getNameList() As String()
            Get
                getNameList = New String() {"Calibrated (but not coupling-corrected) DUT 1 (.s2p, .w2p)", _
                                            "Calibrated (but not coupling-corrected) DUT 2 (.s2p, .w2p)", _
                                            "Calibrated (but not coupling-corrected) DUT 3 (.s2p, .w2p)", _
                                            "Calibrated (but not coupling-corrected) DUT 4 (.s2p, .w2p)", _
                                            "Calibrated (but not coupling-corrected) DUT 5 (.s2p, .w2p)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                SetFileExtensions = New String() {".s2p", ".meas", ".meas_archive", ".s4p", ".w2p"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer

            Get
                setFrequencyList = -2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer

            Get
                setTimeList = -1
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()

            Get
                getPullDownList1 = New String() {"Only solve calibration problem", "Solve calibration problem, correct DUT1", "Solve calibration problem, correct DUT1-DUT2", "Solve calibration problem, correct DUT1-DUT3", "Solve calibration problem, correct DUT1-DUT4", "Solve calibration problem, correct DUT1-DUT5"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()

            Get
                getPullDownList2 = New String() {"Solve full coupling model", "Solve symmetric coupling model (S14=S23)"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()

            Get
                getPullDownList3 = Nothing
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()

            Set(ByVal PullDownSelections() As Integer)
                ' Needs at least 3 entries, one per pull-down.
                myPullDownSelection1 = PullDownSelections(0)
                myPullDownSelection2 = PullDownSelections(1)
                myPullDownSelection3 = PullDownSelections(2)
            End Set
        End Property

        Public ReadOnly Property getTextBoxDescription() As String

            Get
                getTextBoxDescription = ""
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String

            'Sets values in text box in dialog box to reflect file input into measurement

            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                getDescription = New String() {"This post processor creates a correlated second-tier VNA S-parameter 16-term interior-crosstalk calibration model to correct for coupling. This second-tier correction should be applied to DUT data corrected by the VNA Uncertainty Calculator.", _
                                               vbCrLf, _
"The post processor also calculates uncertainty due to lack of fit to the coupling error model, and adds these uncertainties to other sources of uncertainty. ", _
    vbCrLf, _
                                                "The approach is based on C. F. J. Wu, Jackknife, Bootstrap and Other Resampling Methods in Regression Analysis, Dec. 1986, Section 7. ", vbCrLf, _
                                               "Default frequency list comes from the VNA S-parameter calibration model.", vbCrLf, _
                                               "Written by Alex Morgan."}
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                setConditionLocations = Nothing
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                setConditionNameList = Nothing
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                getResultExtension = ".s4p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim myTitle As String
                myTitle = "VNA Coupling Correction."
                getTitle = myTitle
            End Get
        End Property
        Public ReadOnly Property GetOutputNames() As String()
            Get
                Dim Names() As String = Nothing
                'This is an optional property.
                'Leave the subroutine in the class module but don't fill it in if
                ' you want default naming
                'Otherwise fill it in.

                ReDim Names(myNumberDUTs)
                ' Index 0 names the coupling solution and 1..N name the corrected DUTs, matching
                ' the order of the array returned by CalibrateDUTs.
                Names(0) = "\CouplingCorrection"
                If myNumberDUTs > 0 Then
                    For i = 1 To myNumberDUTs
                        Names(i) = "\CorrectedDUT" & i.ToString
                    Next

                End If


                'Optional
                'if you do not put in this routine,there is default behavior
                GetOutputNames = Names
            End Get

        End Property

        Public Function getRealMatrix(ByVal MechValues() As Object, _
                                 ByVal MechanismList1 As MechanismList, _
                                 ByVal MultipleModelInput() As Object) As Object()
            'This is the name of the function that is being run from PostProcessor.
            'Type must be same as in PostProcessor dialog box for initially calling function.
            'If it is scalar, set to nothing.
            'Set signFactor to 1 or -1 depending on whether increasing signal increases data
            ' or decreases data.
            'If not an initial measureement to fit to, set to Nothing.
            getRealMatrix = Nothing

            'This is a routine for users to write themselves. These are guidelines.
            'A Mechanism List contains both:
            '	a list of mechanisism names and values called myMechanism() and MyNewValue()
            '	and a MyFrequencyList as defined by the VirtualInstrument at the time of
            '	initialization.
            'You want to create and fill in a RealMatrix object associated with the current
            ' MechanismList1. getData=dataRealMatrix. This has a list with the frequency
            ' data from the Frequency or Time List, and possibly other lists with the information
            ' needed for a meaningful plot of Data or additional PostProcessor inputs. (Ask the
            ' VirtualInstrument for the format of any additional parameters needed for future
            ' information or post processing.
            'Make up to five passes of timeList setup here for example to determine for later data points
            ' the frequency lists for all times (for example to initialize interpolation for smoothing).
            'For most post processor modules, it is easiest to initialize a RealMatrix to
            ' an empty matrix of the needed size by setting its number of rows and columns,
            ' and then fill in the matrix element by element, in the most efficient loop
            ' structure. In a simple post processor like S11(Open)-S11(Short) this is
            ' straightforward. Other more complicated post processors may perform one or 
            ' more vector operations (addition, multiplication, transposition) in order to get 
            ' the post processor result.
            ' The RealMatrix object is private to the Complex_Number_Class module so can
            ' not be seen directly by the PostProcessorModule. However, a RealMatrix based
            ' class can read or write a RealMatrix instance VariantData property according
            ' to the column names in its associated RealMatrix object, where VariantData is a function
            ' which returns a VariantMatrix (2 dimensional array which is all real doubles
            ' or all strings).
            ' Array rows correspond to different rows the RealMatrix.
            ' Array columns correspond to different rows the RealMatrix.
            ' A called including a MechanismList and a RealMatrix could fill in its RealMatrix row by row using

            'The AddData or getData commands will add or obtain information to a particular
            'cell in the RealMatrix.

            Dim myRealMatrix As RealMatrix
            ' Setup and count checks run only on the initialization pass. A failed check returns a
            ' 1 × 1 matrix instead of fitting.
            If MechanismList1.InitializeFlag Then
                Call InitializeFirstTime(MechValues, MechanismList1, MultipleModelInput)
                If MechanismList1.FatalError Then
                    myRealMatrix = New RealMatrix(1, 1, "")
                    getRealMatrix = ToArray(myRealMatrix)
                    Exit Function

                End If

            End If
            ' One S-parameter matrix per coupling standard, in MultipleModelInput order; the
            ' residual arrays below are indexed the same way.
            Dim MechRealMatrix(myNumberCouplingMeasurements - 1) As RealMatrix
            For i = 0 To myNumberCouplingMeasurements - 1
                MechRealMatrix(i) = MultipleModelInput(i).getSParams(MechanismList1)
            Next i
            Dim myFrequencyList As RealMatrix = MechanismList1.FrequencyList
            ' The 33 columns hold the frequency plus the real and imaginary parts of the 16
            ' four-port S-parameters (1 + 2 × 16).
            myRealMatrix = New RealMatrix(myFrequencyList.NRows, 33, ".s4p")
            If AddResidualUncert = False Then
                'if we don't want to add residual uncertainty, (meaning we want to find fewer parameters than 
                'residuals) just fit to data without resampling data
                Call FindBeta(MechanismList1, myRealMatrix, MechRealMatrix)

                getRealMatrix = CalibrateDUTs(myRealMatrix, MechanismList1, MechValues)
                Exit Function


            Else
                ' This first pass must run before any Monte Carlo pass. It stores ResidualYsNom,
                ' which the UseNominalResidualYsMean branch and the final Else branch reuse.
                If MechanismList1.InitializeFlag Then
                    'On first pass to postprocessor, just fit to measured (non-resampled data)
                    Call FindBeta(MechanismList1, myRealMatrix, MechRealMatrix)
                    ReDim ResidualYsNom(myNumberCouplingMeasurements - 1)
                    ' CalculateResiduals needs the fit FindBeta has just made, so these two calls
                    ' must stay in this order.
                    Call CalculateResiduals(MechanismList1, myRealMatrix, MechRealMatrix, ResidualYsNom)
                    getRealMatrix = CalibrateDUTs(myRealMatrix, MechanismList1, MechValues)
                    Exit Function

                ElseIf MechanismList1.IsMonteCarloSimulation = True Then
                    'the routine below is evoked by the software doing one of the following things
                    'compute nominal value: PostProcessor:GatherVariation, computing nominal value of measured variables; 
                    'GetRealMatrixUsedByFitMeasuredNominal: doing fit to measured variables, for VFFitMeasured post processor, for use
                    'in initializing mechanism list structure (used by PostProcessor:initializeUncertainty routine);
                    'getRealMatrixOld_Experimental: on first call to PostProcessor:getRealMatrix when computing sensitivity coeffients;
                    'DoGradientSearch: on every pass to compute uncertainty (to keep mechanism list updated for subsequent processing)
                    'GatherVariation for Monte Carlo simulation.

                    If MechanismList1.UseNominalResidualYsMean = True Then
                        'when called from PostProcessor:initializeUnceratinty when initializing mechanismlist1
                        'In this mode residuals are added to nominal case (rather than resampled in Monte Carlo manner)
                        Call FindBeta(MechanismList1, myRealMatrix, MechRealMatrix, ResidualYsNom)
                        getRealMatrix = CalibrateDUTs(myRealMatrix, MechanismList1, MechValues, ResidualYsNom)
                        Exit Function

                    ElseIf MechanismList1.UseResidualYsMean = False And MechanismList1.CalculateResidualYsMean = False Then
                        'Do Monte Carlo simulation to add uncertainty
                        'If true, then during Monte Carlo analysis PostProcessor:GatherVariation routine
                        ' is resampling the residual on every pass through the PostProcessor.                                       
                        Call FindBeta(MechanismList1, myRealMatrix, MechRealMatrix)
                        ' Fit first to get the residuals of the current data, then refit with
                        ' those residuals added. The second FindBeta depends on the result of the
                        ' first.
                        Dim ResidualYs(myNumberCouplingMeasurements - 1) As ComplexMatrix
                        Call CalculateResiduals(MechanismList1, myRealMatrix, MechRealMatrix, ResidualYs)

                        'ResidualYs has resampled value.  OK to fit to resampled residuals and then add nominal residuals before calibrating.
                        Call FindBeta(MechanismList1, myRealMatrix, MechRealMatrix, ResidualYs)
                        getRealMatrix = CalibrateDUTs(myRealMatrix, MechanismList1, MechValues, ResidualYs)
                        Exit Function
                    ElseIf MechanismList1.CalculateResidualYsMean = True Then
                        'In this case, if we want to account for uncertainty in residual value
                        ' due to uncertainty in measured coupling term data, then must add offset here.  
                        'Note that when doing "Post" processing in Linear VNA Box, need to set
                        ' SetNumberOfMonteCarloRuns to 1 (in uncertainty box) in order to skip redoing calibration.
                        ' After first pass through, the MechanismList structure holds the mean values of
                        ' the coupling measurements.

                        Call FindBeta(MechanismList1, myRealMatrix, MechRealMatrix)
                        Dim ResidualYs(myNumberCouplingMeasurements - 1) As ComplexMatrix
                        Call CalculateResiduals(MechanismList1, myRealMatrix, MechRealMatrix, ResidualYs)
                        ' The residuals are stored in MechanismList1 so that later passes with
                        ' UseResidualYsMean set can reuse them. The DUTs on this pass get no
                        ' residual offset.
                        MechanismList1.ResidualYsMean = ResidualYs
                        getRealMatrix = CalibrateDUTs(myRealMatrix, MechanismList1, MechValues)
                        Exit Function

                    ElseIf MechanismList1.UseResidualYsMean = True Then
                        'On later passes through, you want to either alter or not alter the mean 
                        ' coupling value depending on what is wanted.  Note this does not depend
                        ' on the UseNominalResidualYsMean. Don't add offset again here.
                        Dim ResidualYs(myNumberCouplingMeasurements - 1) As ComplexMatrix
                        ' Relies on ResidualYsMean having been stored by an earlier
                        ' CalculateResidualYsMean pass.
                        MechanismList1.CopyResidualYsMean(ResidualYs)
                        Call FindBeta(MechanismList1, myRealMatrix, MechRealMatrix, ResidualYs)
                        getRealMatrix = CalibrateDUTs(myRealMatrix, MechanismList1, MechValues, ResidualYs)
                        Exit Function

                    End If
                Else
                    'if UseNominalResidualYsMean = False, (meaning we want to add
                    ' residual uncertainty (only allowed in Monte Carlo analysis) and when MechanismList1.InitializeFlag = False (not first
                    'time through),
                    'then this post processor behavest just like vffitmeasured
                    'PostProcessor:GatherVariation routine is resampling the residuals, adding them
                    ' to the nominal residual value, and adding them to the original data so the
                    ' other post processor routine can GatherVariation of updated post processor results
                    ' for computing the MonteCarlo uncertainty.
                    Call FindBeta(MechanismList1, myRealMatrix, MechRealMatrix, ResidualYsNom)
                    ' Outside Monte Carlo, later passes refit and correct using the nominal
                    ' residuals from the first pass.
                    getRealMatrix = CalibrateDUTs(myRealMatrix, MechanismList1, MechValues, ResidualYsNom)
                    Exit Function

                End If
            End If


            'If you have different DataTypes output, declare then in optional property
            'DataType

            'sentence to help user get from ideal to approximation problem here.
            ' Put it in the reference (before the actual post processor calculation)
            ' or stick a comment in the literature.

            Call MsgBox("CustomFormControls:Post_InternalCouplingModel:getRealMatrix - Did not hit expected return.")


            ' Reached only when no Monte Carlo branch matched; it returns the matrix as allocated
            ' above, without a fit.
            getRealMatrix = ToArray(myRealMatrix)
        End Function

        Private Sub InitializeFirstTime(ByRef MechValues() As Object, ByRef MechanismList1 As MechanismList, ByRef MultipleModelInput() As Object)
            ' Residual uncertainty is turned on only when ResidualParameterValues was given a
            ' non-empty array. Nothing here turns it back off, so it stays on for this object and
            ' its clones.
            If IsNothing(myParameterValues) = False Then
                If myParameterValues.Length > 0 Then
                    AddResidualUncert = True

                End If

            End If


            ' The pull-down 1 index equals the DUT count: 0 solves the calibration only, and 5
            ' corrects DUT1 to DUT5. A value of -1 (no selection yet) corrects none.
            myNumberDUTs = myPullDownSelection1
            If myNumberDUTs > 0 Then
                For i = 0 To myNumberDUTs - 1
                    ' Stops at the first missing DUT and flags a fatal error, which getRealMatrix
                    ' turns into a 1 × 1 result.
                    If IsNothing(MechValues(i)) Then
                        MechanismList1.ErrorReport = "First " & myNumberDUTs.ToString & " DUTs not all defined!"
                        MechanismList1.FatalError = True
                        Exit Sub

                    End If

                Next i

            End If


            ' NCouplingTerms must be set before the count checks and before
            ' NumberOfDegreesOfFreedom is used.
            Call FindCouplingTermIndices()
            myNumberCouplingMeasurements = MultipleModelInput.Length
            Select Case myPullDownSelection2
                Case -1, 0
                    ' The full model needs at least 4 standards, or 6 when residual uncertainty is
                    ' added; -1 is handled like 0. With 6 standards and 4 coupling terms,
                    ' NumberOfDegreesOfFreedom is 2 × (6 - 4) = 4.
                    If myNumberCouplingMeasurements < 4 Then
                        MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                        MechanismList1.FatalError = True

                    End If

                    If AddResidualUncert And myNumberCouplingMeasurements < 6 Then
                        MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                        MechanismList1.FatalError = True
                        Exit Sub

                    End If

                Case Else
                    ' The symmetric model needs at least 3 standards, or 5 when residual
                    ' uncertainty is added.
                    If myNumberCouplingMeasurements < 3 Then
                        MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                        MechanismList1.FatalError = True
                        Exit Sub


                    End If

                    If AddResidualUncert And myNumberCouplingMeasurements < 5 Then
                        MechanismList1.ErrorReport = "Not enough corrected coupling matrices!"
                        MechanismList1.FatalError = True

                    End If
            End Select

        End Sub


        ''' <summary>
        ''' Sets NPorts to 2 and NCouplingTerms to 4, or to 3 when pull-down 2 is 1 (symmetric model).
        ''' </summary>
        Private Sub FindCouplingTermIndices()
            NPorts = 2
            NCouplingTerms = 4
            If myPullDownSelection2 = 1 Then
                NCouplingTerms = 3
            End If
        End Sub


        Private Function CalibrateDUTs(ByRef mySolution As RealMatrix, ByRef MechanismList1 As MechanismList, ByRef MechValues() As Object, Optional ByRef ResidualYsMC() As ComplexMatrix = Nothing) As Object()
            If myNumberDUTs > 0 Then
                ' The result has myNumberDUTs + 1 entries: index 0 is the fitted coupling solution
                ' and 1..N are the corrected DUTs, in the same order as GetOutputNames.
                Dim DUTInput(myNumberDUTs) As Object
                DUTInput(0) = mySolution
                Dim PreSolution As New MechanismList(MechanismList1.FrequencyList, 1, -0.01, False, "", 0, False, 0, False, 0, 0, 0, 5, 0.001)
                ' Each DUT is corrected through PreSolution, which carries the fitted solution.
                PreSolution.PreSolution = mySolution
                Dim myRealMatrix1 As RealMatrix

                For i = 1 To myNumberDUTs
                    ' DUT i comes from MechValues(i - 1); InitializeFirstTime has checked that the
                    ' first myNumberDUTs entries are set. The coupling correction is applied first
                    ' and any residual offset is added afterwards.
                    myRealMatrix1 = MechValues(i - 1).getSParams(MechanismList1)

                    'For Ideal DUT, just calibrate to it now.
                    myRealMatrix1.Calibrate(PreSolution, True)

                    ' Residuals are added only when a residual array is passed. The plain-fit and
                    ' CalculateResidualYsMean branches of getRealMatrix pass none, so their DUTs
                    ' are corrected by the fit alone.
                    If IsNothing(ResidualYsMC) = False Then
                        For kCoupled = 0 To myNumberCouplingMeasurements - 1

                            'if you want to add resampled residuals, then add it to the measured
                            ' coupling data, correct the data, then calibrate the DUT.
                            'Note: this assumes that residuals for both s11 and s12
                            ' are twice what they would be if no resampled data
                            Dim randomSign As Double = 1
                            If MechanismList1.IsMonteCarloSimulation Then
                                ' Pointer 0 gives (0 - 1) Mod N = -1, because VB Mod keeps the
                                ' sign of the dividend. No standard then matches, so no residual
                                ' is added on that pass.
                                If MechanismList1.Pointer = 0 Then
                                    Call MsgBox("CustomFormControls:Post_InternalCouplingModel:CalibrateDUTs - Did not expect MechanismList1.Pointer = 0.")
                                End If
                                If MechanismList1.IsMonteCarloSimulation Then
                                    ' In Monte Carlo runs each pass adds the residual of just one
                                    ' standard, cycling with Pointer. With 5 standards, Pointer 1
                                    ' picks standard 0, Pointer 7 picks standard 1 ((7 - 1) Mod
                                    ' 5), and Pointer 6 picks standard 0 again.
                                    If (MechanismList1.Pointer - 1) Mod myNumberCouplingMeasurements <> kCoupled Then
                                        Continue For


                                    End If
                                End If
                                randomSign = 1
                            Else
                                ' Outside Monte Carlo every standard's residual is added, each one
                                ' scaled by this factor. With 5 standards the factor is Sqrt(1/4)
                                ' = 0.5. The count checks in InitializeFirstTime keep the divisor
                                ' positive.
                                randomSign = Math.Sqrt(1 / (myNumberCouplingMeasurements - 1))
                            End If
                            Dim myFrequencyList As RealMatrix = PreSolution.FrequencyList
                            For jFrequency = 1 To myFrequencyList.NRows

                                Select Case myRealMatrix1.DataType
                                    Case ".s2p"
                                        ' The offset is sign × this DUT's entry in
                                        ' myParameterValues × Sqrt(dof_factor) × the first element
                                        ' of the standard's residual at this frequency row.
                                        ' myParameterValues needs an entry for every DUT, and
                                        ' dof_factor must not be negative, or Math.Sqrt returns
                                        ' NaN.
                                        myRealMatrix1.Element(jFrequency, 4) = myRealMatrix1.Element(jFrequency, 4) + randomSign * myParameterValues(i - 1) * Math.Sqrt(dof_factor) * ResidualYsMC(kCoupled).Element(jFrequency, 1).Re
                                        myRealMatrix1.Element(jFrequency, 5) = myRealMatrix1.Element(jFrequency, 5) + randomSign * myParameterValues(i - 1) * Math.Sqrt(dof_factor) * ResidualYsMC(kCoupled).Element(jFrequency, 1).Im
                                        ' Columns 6/7 receive the same complex offset as columns
                                        ' 4/5.
                                        myRealMatrix1.Element(jFrequency, 6) = myRealMatrix1.Element(jFrequency, 6) + randomSign * myParameterValues(i - 1) * Math.Sqrt(dof_factor) * ResidualYsMC(kCoupled).Element(jFrequency, 1).Re
                                        myRealMatrix1.Element(jFrequency, 7) = myRealMatrix1.Element(jFrequency, 7) + randomSign * myParameterValues(i - 1) * Math.Sqrt(dof_factor) * ResidualYsMC(kCoupled).Element(jFrequency, 1).Im
                                    Case ".w2p"
                                        For kWaveform = 2 To myRealMatrix1.NCols Step 8
                                            Dim mySE22_REFLECTION As Complex = New Complex(myRealMatrix1.Element(jFrequency, kWaveform), myRealMatrix1.Element(jFrequency, kWaveform + 1))
                                            myRealMatrix1.Element(jFrequency, kWaveform + 6) = myRealMatrix1.Element(jFrequency, kWaveform + 6) + (randomSign * myParameterValues(i - 1) * Math.Sqrt(dof_factor) * ResidualYsMC(kCoupled).Element(jFrequency, 1) * mySE22_REFLECTION).Re
                                            myRealMatrix1.Element(jFrequency, kWaveform + 7) = myRealMatrix1.Element(jFrequency, kWaveform + 7) + (randomSign * myParameterValues(i - 1) * Math.Sqrt(dof_factor) * ResidualYsMC(kCoupled).Element(jFrequency, 1) * mySE22_REFLECTION).Im
                                            Dim mySE11_REFLECTION As Complex = New Complex(myRealMatrix1.Element(jFrequency, kWaveform), myRealMatrix1.Element(jFrequency, kWaveform + 1))
                                            myRealMatrix1.Element(jFrequency, kWaveform + 2) = myRealMatrix1.Element(jFrequency, kWaveform + 2) + (randomSign * myParameterValues(i - 1) * Math.Sqrt(dof_factor) * ResidualYsMC(kCoupled).Element(jFrequency, 1) * mySE11_REFLECTION).Re
                                            myRealMatrix1.Element(jFrequency, kWaveform + 3) = myRealMatrix1.Element(jFrequency, kWaveform + 3) + (randomSign * myParameterValues(i - 1) * Math.Sqrt(dof_factor) * ResidualYsMC(kCoupled).Element(jFrequency, 1) * mySE11_REFLECTION).Im
                                        Next kWaveform
                                    ' Data types other than .s2p and .w2p get no residual offset.
                                    Case Else
                                End Select

                            Next jFrequency
                        Next kCoupled

                    End If
                    DUTInput(i) = New RealMatrix
                    DUTInput(i).fill(myRealMatrix1)

                Next i
                CalibrateDUTs = DUTInput

            Else
                ' With no DUTs selected, only the coupling solution is returned.
                CalibrateDUTs = ToArray(mySolution)
            End If


        End Function


    End Class

End Module
