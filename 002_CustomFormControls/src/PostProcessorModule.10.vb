' Fits a physical model's forceable parameter values to measured two-port S-parameter data with
' the ALGLIB Levenberg–Marquardt optimizer, then returns the model's S-parameters at the fitted
' values. getRealMatrix loads and prepares the model while myFirstTime is set. It builds a scaled
' start vector from the forceable values, picks a stopping test and an optional frequency window
' from pull-down selections, and runs minlmoptimize. The optimizer calls function1_fvec
' repeatedly; each call pushes trial values into the model's mechanism list and returns
' model-minus-measurement residuals. Both methods share the model, the mechanism list, the scales,
' the measured matrix and the mMin/mMax window, and getRealMatrix must set all of them before
' optimizing. A second class lists a fitting post processor's inputs, file extensions and
' pull-down choices, and deep-copies itself through binary serialization.
#Region "Imports"

Imports Agilent.SA.Vsa
Imports System.Math
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports CustomFormControls.modRealFunctions
Imports CustomFormControls.CalFileObject
Imports CustomFormControls.MenuModule
Imports alglib
Imports CustomFormControls.PostProcessorModule



#End Region

Partial Public Module PostProcessorModule

#Region "Class Post_FitMeasuredData"

    ''' <summary>
    ''' A class to curve-fit measured S-parameter data with a Physical Model
    ''' </summary>

    Partial Public Class Post_FitMeasuredData
        Implements ICloneable

        Public Function getRealMatrix(ByVal MechValues() As Object, _
                                              ByVal MechanismList1 As MechanismList, _
                                              ByVal MultipleModelInput() As Object) As Object()
            ' The measured matrix is kept in a field so function1_fvec can read it during
            ' optimization. Column 1 holds frequency and columns 2–9 hold real/imaginary pairs, of
            ' which the code uses 2–3 for S11 and 8–9 for S22.
            myRealMatrix0 = MechValues(0).getSParams(MechanismList1)
            Dim mRows, mFunctions, maxIterations As Integer
            Dim EpsX, EpsF, EpsG As Double
            Dim CorrectedS2PMeasurements() As Double
            Dim CorrectedS2PMeasurement As Object
            Dim mState As New minlmstate
            Dim mReport As New minlmreport
            Dim counter, counter1, counter4 As Integer
            Dim mLimits() As Boolean
            Dim myRealMatrix As RealMatrix
            ' A wrong column count only records an error report; execution carries on with the
            ' same matrix.
            If myRealMatrix0.NCols <> 9 Then
                MechanismList1.ErrorReport = _
                    "The first input to the PELSALIO Physical-Model-Fit Post Processor was not a 2x2 scattering-parameter matrix"
            End If
            ' myFirstTime is cleared only after a completed fit, so every early exit below leaves
            ' it set and the next call repeats this setup.
            If myFirstTime Then  '''' initialize some variables
                ' On a missing file, the method returns a matrix with the measurement's row count
                ' and nine columns, built without a name, rather than the measured data.
                If My.Computer.FileSystem.FileExists(myTextBoxContents) = False Then
                    MechanismList1.ErrorReport = "The model " + myTextBoxContents + " does not exist!"
                    CorrectedS2PMeasurement = New RealMatrix(myRealMatrix0.NRows, 9, "")
                    getRealMatrix = ToArray(CorrectedS2PMeasurement)
                    Exit Function
                End If
                ' The extension test is case-insensitive because both sides are lower-cased; any
                ' of the four accepted extensions passes.
                If Path.GetExtension(myTextBoxContents).ToLower <> ".model" And _
                        Path.GetExtension(myTextBoxContents).ToLower <> ".model_archive" And _
                        Path.GetExtension(myTextBoxContents).ToLower <> ".cascade" And _
                        Path.GetExtension(myTextBoxContents).ToLower <> ".cascade_archive" Then
                    MechanismList1.ErrorReport = "The file " + myTextBoxContents + " does not have the correct extension."
                    CorrectedS2PMeasurement = New RealMatrix(myRealMatrix0.NRows, 9, "")
                    getRealMatrix = ToArray(CorrectedS2PMeasurement)
                    Exit Function
                End If

                ''''''' define myModel
                Dim doc As New XmlDocument()
                doc.Load(myTextBoxContents)
                ' Path correction and menu expansion run on the XML before the mechanism list and
                ' the model are built, so both are created from the same prepared document.
                CorrectPaths(doc, myTextBoxContents)
                ExpandXMLMenu(doc, False)
                Dim elm As XmlElement = doc.DocumentElement

                ' The model's mechanism list takes its frequency list from the incoming list.
                ' Fitting later compares model and measured rows purely by row index.
                Dim MechanismList2 As New MechanismList(MechanismList1.FrequencyList, 6.95, -0.01, _
                            MechanismList1.IsMonteCarloSimulation, "", 0, False, 0.0, False, 0, 0, 0, 5, 0.001)
                MechanismList2.EpsEff = MechanismList1.EpsEff
                MechanismListModule.ExternalReadInMechanismsFromXML(elm, MechanismList2)
                MechanismList2.CalibrationEngineWillForceValues = True
                MechanismList2.DLLPath = MechanismList1.DLLPath
                myMechanismListModel = MechanismList2
                ' These three arrays are parallel, indexed by mechanism value. Only entries whose
                ' allow flag is True become fit variables.
                myDistributionLimits = MechanismList2.DistributionLimit()
                myAllowForceNewValues = MechanismList2.AllowForceNewValue()
                myNewValues = MechanismList2.NewValue()
                ' The extension chooses the model type; the same prepared document and DLL path go
                ' to either constructor.
                Select Case Path.GetExtension(myTextBoxContents).ToLower
                    Case ".model", ".model_archive"
                        myModel = New ModelSupport(doc, MechanismList1.DLLPath, -1)
                    Case ".cascade", ".cascade_archive"
                        myModel = New CascadeSupport(doc, MechanismList1.DLLPath, -1)
                End Select


                ''''''''''''''' calculate myForcedValuesCount 
                myForcedValuesCount = 0
                ' Counts the forceable values; this count is the number of unknowns handed to the
                ' optimizer.
                For counter = 0 To CInt(myAllowForceNewValues.Count - 1)
                    If myAllowForceNewValues(counter) = True Then myForcedValuesCount = myForcedValuesCount + 1
                Next counter
                ' With no forceable values, the count is zero and these ReDim calls give empty
                ' arrays.
                ReDim myX(myForcedValuesCount - 1)
                ReDim myXDistLimit(myForcedValuesCount - 1)
                ReDim myScales(myForcedValuesCount - 1)
                ' counter4 is the compact index into the fit arrays, and counter walks the full
                ' mechanism arrays; the same mapping is repeated in function1_fvec and after the
                ' fit.
                counter4 = -1
                For counter = 0 To CInt(myAllowForceNewValues.Count - 1)
                    If myAllowForceNewValues(counter) = True Then
                        counter4 = counter4 + 1
                        myX(counter4) = myNewValues(counter)
                        myXDistLimit(counter4) = myDistributionLimits(counter)
                        ' Each variable is scaled by |limit| + |value|, so the optimizer works on
                        ' numbers near unit size. Example: value 2 and limit 0.5 give scale 2.5
                        ' and a start of 0.8; value 0 and limit 0 would give scale 0, which
                        ' becomes 1 to avoid division by zero.
                        myScales(counter4) = Math.Abs(myDistributionLimits(counter)) + Math.Abs(myNewValues(counter))
                        If myScales(counter4) = 0 Then myScales(counter4) = 1
                    End If
                Next counter
                myRealMatrix = New RealMatrix(myRealMatrix0.NRows, 9, "")
                ' Evaluates the model once at its starting values during setup.
                myRealMatrix = myModel.getSParams(myMechanismListModel)


                myMechanismListModel.InitializeFlag = False
            End If

            ' The start vector is rebuilt on every call from myX divided by the scales, so it is
            ' in the optimizer's scaled units.
            ReDim CorrectedS2PMeasurements(myForcedValuesCount - 1)
            For counter = 0 To CInt(myForcedValuesCount - 1)
                CorrectedS2PMeasurements(counter) = myX(counter) / myScales(counter)
            Next counter

            ' mRows is the number of unknowns, one per forceable value.
            mRows = myForcedValuesCount
            ' Only one tolerance becomes nonzero, chosen by the second pull-down (0 gradient, 1
            ' norm, 2 step size). In ALGLIB a zero tolerance disables that test, and maxIterations
            ' = 0 means no iteration limit.
            EpsG = 0.0  '' # gradient stopping condition
            If myPullDownSelection2 = 0 Then
                EpsG = 0.0000000001
            End If
            EpsF = 0.0  '' # norm stopping condition
            If myPullDownSelection2 = 1 Then
                EpsF = 0.0000000001
            End If
            EpsX = 0.0  '' # delta x stopping condition
            If myPullDownSelection2 = 2 Then
                EpsX = 0.0000000001
            End If
            maxIterations = 0
            ' With no frequency window chosen, every measured row takes part in the fit. With one,
            ' a window that no row reaches gives no rows.
            mMax = If(myPullDownSelection3 > 0, 0, myRealMatrix0.NRows)
            mMin = 0

            ' Each case pairs a lower and an upper bound on column 1, in the same units as the
            ' stored frequencies; the rows scanned run from 1 to NRows.
            Select Case myPullDownSelection3
                Case 1
                    ' mMax becomes the last row at or below the upper bound and mMin the last row
                    ' below the lower bound. Rows after mMin up to mMax are fitted.
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 0.02 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 0.005 Then mMin = counter
                    Next
                Case 2
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 0.05 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 0.01 Then mMin = counter
                    Next
                Case 3
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 0.1 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 0.02 Then mMin = counter
                    Next
                Case 4
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 0.2 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 0.05 Then mMin = counter
                    Next
                Case 5
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 0.5 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 0.1 Then mMin = counter
                    Next
                Case 6
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 1.0 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 0.2 Then mMin = counter
                    Next
                Case 7
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 2.0 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 0.5 Then mMin = counter
                    Next
                Case 8
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 5.0 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 1.0 Then mMin = counter
                    Next
                Case 9
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 10 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 2 Then mMin = counter
                    Next
                Case 10
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 20 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 5 Then mMin = counter
                    Next
                Case 11
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 50 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 10 Then mMin = counter
                    Next
                Case 12
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 100 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 20 Then mMin = counter
                    Next
                Case 13
                    For counter = 1 To myRealMatrix0.NRows
                        If myRealMatrix0.Element(counter, 1) <= 200 Then mMax = counter
                        If myRealMatrix0.Element(counter, 1) < 50 Then mMin = counter
                    Next

            End Select

            ' Residual count is the number of fitted rows times 4 when both reflection
            ' coefficients are fitted (selection 0), otherwise times 2. Example: window case 1
            ' over frequencies 0.001, 0.004, 0.01, 0.02, 0.03 gives mMax 4 and mMin 2, so 2 rows
            ' and 8 residuals with selection 0.
            mFunctions = mMax
            If myPullDownSelection3 > 0 Then
                mFunctions = mMax - mMin
            End If
            If myPullDownSelection1 > 0 Then
                mFunctions = 2 * mFunctions
            Else
                mFunctions = 4 * mFunctions
            End If
            ' The clamp comes after the count, so a window whose lower row passes its upper row
            ' has already produced a negative count and takes the error branch.
            If mMin > mMax Then mMin = mMax
            ' With fewer than two residuals, the fit is skipped, FatalError is set and the
            ' measured matrix is returned unchanged.
            If mFunctions < 2 Then
                MechanismList1.ErrorReport = "No frequencies available for fitting; fit not performed."
                MechanismList1.FatalError = True
                getRealMatrix = ToArray(myRealMatrix0)
            Else

                ' No Jacobian is supplied, so ALGLIB estimates derivatives by finite differences
                ' with step 0.001 in scaled units. The residual count here must equal the number
                ' of entries function1_fvec writes.
                minlmcreatev(mRows, mFunctions, CorrectedS2PMeasurements, 0.001, mState)
                minlmsetcond(mState, EpsG, EpsF, EpsX, maxIterations)

                ''''''''''''' run algorithm
                minlmoptimize(mState, AddressOf function1_fvec, Nothing, Nothing)

                ' The best point found overwrites the start vector and is still in scaled units.
                minlmresults(mState, CorrectedS2PMeasurements, mReport)

                ''''''''' reset myX if this is the first time
                If myFirstTime Then
                    ' Only the first fit stores its result in myX, so every later call starts from
                    ' the first fit's values instead of its own previous result.
                    For counter1 = 0 To CInt(myForcedValuesCount - 1)
                        myX(counter1) = CorrectedS2PMeasurements(counter1) * myScales(counter1)
                    Next
                End If

                counter4 = -1
                ReDim mLimits(myAllowForceNewValues.Count - 1)
                ' Writes the fitted values back in real units, using the same compact-index
                ' mapping as setup, and marks exactly those values as forced.
                For counter1 = 0 To CInt(myAllowForceNewValues.Count - 1)
                    mLimits(counter1) = False
                    If myAllowForceNewValues(counter1) = True Then
                        counter4 = counter4 + 1
                        myMechanismListModel.NewValue(counter1) = CorrectedS2PMeasurements(counter4) * myScales(counter4)
                        mLimits(counter1) = True
                    End If
                Next
                myMechanismListModel.ForceNewValue = mLimits


                myRealMatrix = New RealMatrix(myRealMatrix0.NRows, 9, ".s2p")
                myRealMatrix.Vector(1) = myRealMatrix0.Vector(1)
                ' The model is evaluated at the fitted values; this result replaces the matrix
                ' built on the line above.
                myRealMatrix = myModel.getSParams(myMechanismListModel)
                ' When a window is chosen, every row after mMin, up to the last row, is
                ' overwritten with measured data; rows 1..mMin keep the model's values.
                If myPullDownSelection3 > 0 Then
                    For counter1 = mMin + 1 To myRealMatrix0.NRows
                        myRealMatrix.SMatrix(counter1) = myRealMatrix0.SMatrix(counter1)
                    Next counter1
                End If

                ''''''''''' define objPlot and objphasePlot
                If myFirstTime = True Then
                    Dim xmax As Double = 0
                    Dim xmin As Double = 0
                    ' xmax stays 0 unless the first frequency is below 10; it then becomes the
                    ' last frequency, and only a last frequency of exactly 110 also sets xmin to
                    ' 10.
                    If myRealMatrix.Element(1, 1) < 10.0 Then
                        xmax = myRealMatrix.Element(myRealMatrix.NRows, 1)
                    End If
                    If xmax = 110 Then xmin = 10
                    Dim objPlot As New Plot("Frequency (GHz)", "Magnitude (dB)", "Comparison of measured and modeled scattering parameters", False, xmax, xmin)
                    Dim myRealMatrix2 As New RealMatrix(myRealMatrix.NRows, 1, "")
                    counter1 = 2
                    ' S11 curves appear for selections 0 and 1 and S22 curves for every selection
                    ' except 1, matching the residuals chosen in function1_fvec.
                    If myPullDownSelection1 < 2 Then
                        ' Each curve rebuilds a complex vector from a real column plus j times the
                        ' next column before taking dB; model and measurement curves share the
                        ' model's frequency column as x.
                        myRealMatrix2 = dB(myRealMatrix.Vector(counter1) + toComplex(0, 1) * myRealMatrix.Vector(counter1 + 1))
                        objPlot.AddCurve(myRealMatrix.Vector(1), myRealMatrix2, "Model S11", -1, -1, False, True)
                    End If
                    counter1 = 8
                    If myPullDownSelection1 <> 1 Then
                        myRealMatrix2 = dB(myRealMatrix.Vector(counter1) + toComplex(0, 1) * myRealMatrix.Vector(counter1 + 1))
                        objPlot.AddCurve(myRealMatrix.Vector(1), myRealMatrix2, "Model S22", -1, -1, False, True)
                    End If
                    counter1 = 2
                    If myPullDownSelection1 < 2 Then
                        myRealMatrix2 = dB(myRealMatrix0.Vector(counter1) + toComplex(0, 1) * myRealMatrix0.Vector(counter1 + 1))
                        objPlot.AddCurve(myRealMatrix.Vector(1), myRealMatrix2, "Measurement S11", -1, -1, False, True)
                    End If
                    counter1 = 8
                    If myPullDownSelection1 <> 1 Then
                        myRealMatrix2 = dB(myRealMatrix0.Vector(counter1) + toComplex(0, 1) * myRealMatrix0.Vector(counter1 + 1))
                        objPlot.AddCurve(myRealMatrix.Vector(1), myRealMatrix2, "Measurement S22", -1, -1, False, True)
                    End If
                    objPlot.Show()

                    Dim objPhasePlot As New Plot("Frequency (GHz)", "Phase (degrees)", "Comparison of measured and modeled scattering parameters", False, xmax, xmin)
                    counter1 = 2
                    If myPullDownSelection1 < 2 Then
                        ' The phase plot uses the same columns and conditions as the magnitude
                        ' plot, with Phase in place of dB.
                        myRealMatrix2 = Phase(myRealMatrix.Vector(counter1) + toComplex(0, 1) * myRealMatrix.Vector(counter1 + 1))
                        objPhasePlot.AddCurve(myRealMatrix.Vector(1), myRealMatrix2, "Model S11", -1, -1, False, True)
                    End If
                    counter1 = 8
                    If myPullDownSelection1 <> 1 Then
                        myRealMatrix2 = Phase(myRealMatrix.Vector(counter1) + toComplex(0, 1) * myRealMatrix.Vector(counter1 + 1))
                        objPhasePlot.AddCurve(myRealMatrix.Vector(1), myRealMatrix2, "Model S22", -1, -1, False, True)
                    End If
                    counter1 = 2
                    If myPullDownSelection1 < 2 Then
                        myRealMatrix2 = Phase(myRealMatrix0.Vector(counter1) + toComplex(0, 1) * myRealMatrix0.Vector(counter1 + 1))
                        objPhasePlot.AddCurve(myRealMatrix.Vector(1), myRealMatrix2, "Measurement S11", -1, -1, False, True)
                    End If
                    counter1 = 8
                    If myPullDownSelection1 <> 1 Then
                        myRealMatrix2 = Phase(myRealMatrix0.Vector(counter1) + toComplex(0, 1) * myRealMatrix0.Vector(counter1 + 1))
                        objPhasePlot.AddCurve(myRealMatrix.Vector(1), myRealMatrix2, "Measurement S22", -1, -1, False, True)
                    End If
                    objPhasePlot.Show()
                End If

                ' Clearing the flag stops later calls from reloading the model, rebuilding the
                ' scales, resetting myX or plotting again.
                myFirstTime = False

                getRealMatrix = ToArray(myRealMatrix)
            End If

        End Function

        ''' <summary>
        ''' Optimizer callback: turns the scaled trial vector x into forced model values, evaluates
        ''' the model, and fills fi with model-minus-measured differences. obj is not used.
        ''' </summary>
        Public Sub function1_fvec(ByVal x() As Double, ByVal fi() As Double, ByVal obj As Object)
            ' compute fi
            Dim counter, counter1, counter3, counter4 As Integer
            counter = -1
            counter4 = -1
            ' A fresh force-flag array is built on each evaluation, so the model sees exactly the
            ' current trial values as forced.
            Dim mLimits3(myAllowForceNewValues.Count - 1) As Boolean
            For counter1 = 0 To CInt(myAllowForceNewValues.Count - 1)
                mLimits3(counter1) = False
                If myAllowForceNewValues(counter1) = True Then
                    counter4 = counter4 + 1
                    ' x(counter4) × scale undoes the scaling from setup; the order of allowed
                    ' mechanisms must match setup or values land in the wrong mechanisms.
                    myMechanismListModel.NewValue(counter1) = x(counter4) * myScales(counter4)
                    mLimits3(counter1) = True
                End If
            Next
            myMechanismListModel.ForceNewValue = mLimits3

            Dim myRealMatrix3 As RealMatrix
            Dim frequencyList As RealMatrix = myMechanismListModel.FrequencyList
            myRealMatrix3 = New RealMatrix(frequencyList.NRows, 9, "")
            ' The model result is compared by row index with the measured matrix.
            myRealMatrix3 = myModel.getSParams(myMechanismListModel)

            Dim counter2 As Integer = 1
            ' With a window chosen, rows up to and including mMin and rows after mMax are
            ' excluded. This keeps the residual count at mMax − mMin.
            If myPullDownSelection3 > 0 Then counter2 = mMin + 1
            ' For each row, residuals go in the order S11 real, S11 imaginary, S22 real, S22
            ' imaginary, skipping pairs the first pull-down excludes. Selection 0 writes four per
            ' row; any other selection writes two. This count has to equal the residual count
            ' passed to minlmcreatev.
            For counter1 = counter2 To mMax Step 1
                counter3 = 2
                If myPullDownSelection1 < 2 Then
                    counter = counter + 1
                    fi(counter) = myRealMatrix3.Element(counter1, counter3) - myRealMatrix0.Element(counter1, counter3)
                    counter3 = 3
                    counter = counter + 1
                    fi(counter) = myRealMatrix3.Element(counter1, counter3) - myRealMatrix0.Element(counter1, counter3)
                End If
                If myPullDownSelection1 <> 1 Then
                    counter3 = 8
                    counter = counter + 1
                    fi(counter) = myRealMatrix3.Element(counter1, counter3) - myRealMatrix0.Element(counter1, counter3)
                    counter3 = 9
                    counter = counter + 1
                    fi(counter) = myRealMatrix3.Element(counter1, counter3) - myRealMatrix0.Element(counter1, counter3)
                End If
            Next counter1

        End Sub

    End Class

#End Region

#Region "Class Post_FitMeasuredDataBetter"

    ''' <summary>
    ''' A class to curve-fit measured S-parameter data with a Physical Model
    ''' </summary>

    <Serializable()> _
    Partial Public Class Post_FitMeasuredDataBetter
        Implements ICloneable

        ''' <summary>
        ''' Makes a deep copy by serializing this object into a memory stream and reading it back.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim memstream As New MemoryStream()
            Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            formatter.Serialize(memstream, Me)
            memstream.Seek(0, SeekOrigin.Begin)
            Dim model2 As Post_FitMeasuredDataBetter = formatter.Deserialize(memstream)
            ' myModel is marked NonSerialized, so the deserialized copy has no model; when one
            ' exists, it is copied separately with its own clone method.
            If Not IsNothing(myModel) Then
                model2.myModel = myModel.clone
            End If
            Return model2

        End Function
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The three pull-down selections start at -1 until they are assigned.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myDistributionLimits() As Double
        Private myAllowForceNewValues() As Boolean
        Private myForceNewValues() As Boolean
        Private myNewValues() As Double
        Private myMechanismNames() As String
        Private myMechanismNamesThatChange() As String


        ''' <summary>
        ''' Excluded from binary serialization, which is why Clone copies it by hand.
        ''' </summary>
        <NonSerialized()> Private myModel As Object

        ''' <summary>
        ''' Starts True, so a new or freshly cloned instance with a True flag repeats its setup.
        ''' </summary>
        Private myFirstTime As Boolean = True
        Private myMechanismListModel As MechanismList
        Private myForcedValuesCount As Integer = 0
        ''' <summary>
        ''' myX, myXDistLimit and myScales are meant to share one compact index over the values
        ''' whose allow flag is True.
        ''' </summary>
        Private myX() As Double
        Private myXDistLimit() As Double
        Private myScales() As Double
        Private myRealMatrix0 As RealMatrix
        ''' <summary>
        ''' Row bounds of the fitting window shared between methods of the class.
        ''' </summary>
        Private mMax, mMin As Integer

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

        ''' <summary>
        ''' One flag per pull-down; all three are False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Dim myGetResetOnPullDownSelect(2) As Boolean
                myGetResetOnPullDownSelect(0) = False
                myGetResetOnPullDownSelect(1) = False
                myGetResetOnPullDownSelect(2) = False
                Return myGetResetOnPullDownSelect
            End Get
        End Property

        ''' <summary>
        ''' Five input labels; the first takes the measurements and the other four take frequency
        ''' bounds in GHz.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim myGetNameList(4) As String
                myGetNameList(0) = "Corrected S-parameter measurements to be fitted (.meas)"
                myGetNameList(1) = "Start fit at (GHz, .parameter)"
                myGetNameList(2) = "Stop fit at (GHz, .parameter)"
                myGetNameList(3) = "Start using measured data in output file at (GHz, .parameter)"
                myGetNameList(4) = "Stop using measured data in output file at (GHz, .parameter)"
                Return myGetNameList
            End Get
        End Property

        ''' <summary>
        ''' Five accepted extensions for inputs: raw and archived measurement files and two
        ''' parameter forms.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim mySetFileExtensions(4) As String
                mySetFileExtensions(0) = ".s2p"
                mySetFileExtensions(1) = ".meas"
                mySetFileExtensions(2) = ".meas_archive"
                mySetFileExtensions(3) = ".parameter"
                mySetFileExtensions(4) = ".sumofparameters"
                Return mySetFileExtensions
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

        ''' <summary>
        ''' Seven choices whose index is the selection value, from both reflection coefficients (0)
        ''' to S12 alone (6).
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim myPullDownList(6) As String
                myPullDownList(0) = "Fit reflection coefficient of both ports"
                myPullDownList(1) = "Fit reflection coefficient of port 1 only"
                myPullDownList(2) = "Fit reflection coefficient of port 2 only"
                myPullDownList(3) = "Fit all scattering parameters"
                myPullDownList(4) = "Fit transmission coefficient S21 and S12"
                myPullDownList(5) = "Fit transmission coefficient S21"
                myPullDownList(6) = "Fit transmission coefficient S12"
                Return myPullDownList
            End Get
        End Property

        ''' <summary>
        ''' Three choices, one per stopping test.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim myPullDownList(2) As String
                myPullDownList(0) = "Gradient stopping condition"
                myPullDownList(1) = "Norm stopping condition"
                myPullDownList(2) = "Delta x stopping condition"
                Return myPullDownList
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Dim myPullDownList() As String
                Return myPullDownList
            End Get
        End Property


    End Class

#End Region


End Module
