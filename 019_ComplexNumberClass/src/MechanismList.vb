' Holds the shared state for a run over a frequency grid: an effective-permittivity table, three
' working matrices with snapshot copies, and a list of named mechanisms kept as parallel arrays.
' AddName builds the mechanism list. IncrementPointer then walks it, either marking one mechanism
' at a time as perturbed or, in Monte Carlo mode, advancing every mechanism's sub-index cyclically
' and flipping the before/after switch. StoreValuesToCash and RefreshValuesFromCash save and
' restore the working matrices and forced values around a perturbed pass. Residual matrices are
' summed through ResidualYsMean, divided by ScaleResidualYsMean and read back with
' CopyResidualYsMean.
Option Strict On
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.VisualBasic.ControlChars
Imports System.Math
Imports System.Array
''' <summary>
''' Marked Serializable because Clone deep-copies the object through a BinaryFormatter round trip,
''' so every field type must be serializable too.
''' </summary>
<Serializable()> Public Class MechanismList
    Implements ICloneable
    ''' <summary>
    ''' The permittivity table has three columns: frequency, real part and the frequency-scaled
    ''' imaginary part, as filled by the constructor or the EpsEff setter.
    ''' </summary>
    Private myEpsEff As New RealMatrix(1, 1, "")
    Private myEpsEff_Cashed As New RealMatrix(1, 1, "")
    ''' <summary>
    ''' These are only the defaults. The constructor overwrites both from its arguments.
    ''' </summary>
    Private myEpsEffR As Double = 1, myEpsEffI As Double = -0.01
    Private mySecondtierCalibration As Boolean = False
    Private myFixtureLength1 As Double = 0.0, myFixtureLength2 As Double = 0.0
    Private myRefPlaneTranslation As Double = 0.0
    Private myPreSolution As New RealMatrix(1, 1, "")
    Private myPreSolution_Cashed As New RealMatrix(1, 1, "")
    Private mySwitchTerms As New RealMatrix(1, 1, "")
    Private mySwitchTerms_Cashed As New RealMatrix(1, 1, "")
    Private myIsolationTerms As New RealMatrix(1, 1, "")
    Private myIsolationTerms_Cashed As New RealMatrix(1, 1, "")
    ''' <summary>
    ''' InitializeFlag also drives the before/after switch in Monte Carlo mode; see its setter.
    ''' </summary>
    Private myPreSolutionFlag As Boolean = True, myInitializeFlag As Boolean = True
    Private myFrequencyList As New RealMatrix(1, 1, "")
    Private myTimeList As New RealMatrix(1, 1, "")
    Private myMagnitudePhaseInterpolationIndex As Integer = 0
    Private myIsMonteCarloSimulation As Boolean = False
    Private myErrorList As String = ""
    Private myFatalError As Boolean = False
    Private mySaveDirectory As String = Nothing
    Private mySP1_FileName As String = "", mySP2_FileName As String = ""
    ''' <summary>
    ''' Starts at -1 so the first non-Monte Carlo IncrementPointer lands on mechanism 0.
    ''' ResetPointer does not touch it.
    ''' </summary>
    Private myIterationPointer As Integer = -1
    Private mySubIterationPointer As Integer = 0
    ''' <summary>
    ''' Holds 1 after "AfterCalibration", -1 after "BeforeCalibration", and 0 otherwise. In Monte
    ''' Carlo mode a nonzero value flips sign on each IncrementPointer.
    ''' </summary>
    Private myBeforeAfterSwitch As Integer = 0
    Private myBeforeAfterSwitchLock As Boolean = False
    ''' <summary>
    ''' The arrays from here down to myNewValue_Cashed are indexed by mechanism position and grown
    ''' together by AddName, so they must keep equal lengths.
    ''' </summary>
    Private myListOfNames() As String = Nothing
    Private myIsPerturbed() As Boolean = Nothing
    Private myDistributionLimit() As Double = Nothing
    Private myListOfdofs() As Double = Nothing
    Private mySubIndex() As Integer = Nothing, mySubIndexCount() As Integer = Nothing
    Private myPointer As Integer = 0
    Private myAllowForceNewValue() As Boolean = Nothing
    Private myForceNewValue() As Boolean = Nothing
    Private myNewValue() As Double = Nothing
    Private myNewValue_Cashed() As Double = Nothing
    Private myCalibrationEngineWillForceValues As Boolean = False
    Private myTurnOffInterpolation As Boolean = False
    Private myCalculateResidualYsMean As Boolean = False
    Private myUseResidualYsMean As Boolean = False
    Private myUseNominalResidualYsMean As Boolean = False
    ''' <summary>
    ''' Holds a running sum of residual matrices until ScaleResidualYsMean turns it into a mean.
    ''' </summary>
    Private myResidualYsMean() As ComplexMatrix = Nothing
    Private myDLLPath As String = ""
    Private myRandomSeed As Single = 0.0
    Private myExperimentName As String = ""
    Private myTLCapacitance As Double = 0.0
    Private myEPS_TRACK_FREQ As Double = 0.0, myEPS_NUMBER_FREQ As Integer = 5, mySIGN_TOL As Double = 1.0E-3
    ''' <summary>
    ''' Points all three working matrices at the same target frequency list for interpolation, in
    ''' slot 0. The snapshot copies are not changed.
    ''' </summary>
    Public Sub InterpolateCalibration(ByRef FrequencyList As RealMatrix)
        myPreSolution.InterpolationFrequencyList(0) = FrequencyList
        mySwitchTerms.InterpolationFrequencyList(0) = FrequencyList
        myIsolationTerms.InterpolationFrequencyList(0) = FrequencyList
    End Sub
    ''' <summary>
    ''' Sizes every working and snapshot matrix to the frequency count, puts the frequencies in
    ''' column 1, and builds the permittivity table from EpsEffR and EpsEffI.
    ''' </summary>
    Public Sub New(ByVal FrequencyList As RealMatrix, ByVal EpsEffR As Double, ByVal EpsEffI As Double, Optional ByVal IsMonteCarloSimulation As Boolean = False, Optional ByVal ExperimentName As String = "", Optional ByVal MagnitudePhaseInterpolationIndex As Integer = 0, Optional ByVal TurnOffInterpolation As Boolean = False, Optional ByVal RefPlaneTranslation As Double = 0.0, Optional ByVal SecondtierCalibration As Boolean = False, Optional ByVal FixtureLength1 As Double = 0.0, Optional ByVal FixtureLength2 As Double = 0.0, Optional ByVal EPS_TRACK_FREQ As Double = 0.0, Optional ByVal EPS_NUMBER_FREQ As Integer = 5, Optional ByVal SIGN_TOL As Double = 1.0E-3)
        myExperimentName = ExperimentName
        ' The frequency list is stored as a single column with its own storage, not as a reference
        ' to the caller's matrix.
        myFrequencyList.ReDimension(FrequencyList.NRows, 1)
        myFrequencyList.Fill(FrequencyList)
        myIsMonteCarloSimulation = IsMonteCarloSimulation
        myMagnitudePhaseInterpolationIndex = MagnitudePhaseInterpolationIndex
        myTurnOffInterpolation = TurnOffInterpolation
        myEPS_TRACK_FREQ = EPS_TRACK_FREQ
        myEPS_NUMBER_FREQ = EPS_NUMBER_FREQ
        mySIGN_TOL = SIGN_TOL
        ' The S-parameter matrix and its snapshot get 33 columns, and the switch and isolation
        ' matrices get 9. Column 1 of each holds the frequencies.
        myPreSolution = New RealMatrix(myFrequencyList.NRows, 33, ".s4p")
        myPreSolution.Vector(1) = myFrequencyList
        myPreSolution.InitializeAsSParams()
        mySwitchTerms = New RealMatrix(myFrequencyList.NRows, 9, ".switch")
        mySwitchTerms.Vector(1) = myFrequencyList
        myIsolationTerms = New RealMatrix(myFrequencyList.NRows, 9, ".iso")
        myIsolationTerms.Vector(1) = myFrequencyList
        myPreSolution_Cashed = New RealMatrix(myFrequencyList.NRows, 33, ".s4p")
        myPreSolution_Cashed.Vector(1) = myFrequencyList
        myPreSolution_Cashed.InitializeAsSParams()
        mySwitchTerms_Cashed = New RealMatrix(myFrequencyList.NRows, 9, ".switch")
        mySwitchTerms_Cashed.Vector(1) = myFrequencyList
        myIsolationTerms_Cashed = New RealMatrix(myFrequencyList.NRows, 9, ".iso")
        myIsolationTerms_Cashed.Vector(1) = myFrequencyList
        myRefPlaneTranslation = RefPlaneTranslation
        myEpsEffR = EpsEffR
        myEpsEffI = EpsEffI
        mySecondtierCalibration = SecondtierCalibration
        myFixtureLength1 = FixtureLength1
        myFixtureLength2 = FixtureLength2
        myEpsEff.ReDimension(myFrequencyList.NRows, 3)
        myEpsEff.Vector(1) = myFrequencyList
        For i As Integer = 1 To myFrequencyList.NRows
            ' A positive EpsEffR means a constant real part, with the imaginary part divided by
            ' frequency. For example, EpsEffR=2.5, EpsEffI=-0.01 and f=10 give row (10, 2.5,
            ' -0.001).
            If EpsEffR > 0.0 Then
                myEpsEff(i, 2) = EpsEffR
                myEpsEff(i, 3) = EpsEffI / myFrequencyList(i, 1)
            Else
                ' Otherwise the real part falls off with frequency and the imaginary part is 0.
                ' For example, EpsEffR=-2 and f=4 give 1 - 4/16 = 0.75. The sign of EpsEffR does
                ' not matter once it is squared.
                myEpsEff(i, 2) = 1.0 - EpsEffR * EpsEffR / (myFrequencyList(i, 1) * myFrequencyList(i, 1))
                myEpsEff(i, 3) = 0.0
            End If
        Next i
        ' Randomize seeds the generator from the system timer, so each instance starts
        ' GetRandomSeedName's chain from a different value.
        Randomize()
        myRandomSeed = Rnd()
    End Sub
    Public Function Copy() As MechanismList
        ' MemberwiseClone copies references, so the mechanism arrays, residual sums and snapshot
        ' matrices stay shared with the original. Only the matrices rebuilt below, and the error
        ' text, are independent.
        Copy = CType(MemberwiseClone(), MechanismList)
        Copy.myErrorList = String.Copy(myErrorList)
        ' Each matrix is rebuilt with the source's size and data type and then filled, so edits to
        ' the copy leave the original alone.
        Copy.myFrequencyList = New RealMatrix(myFrequencyList.NRows, myFrequencyList.NCols, myFrequencyList.DataType)
        Copy.myFrequencyList.Fill(myFrequencyList)
        Copy.myTimeList = New RealMatrix(myTimeList.NRows, myTimeList.NCols, myTimeList.DataType)
        Copy.myTimeList.Fill(myTimeList)
        Copy.myEpsEff = New RealMatrix(myEpsEff.NRows, myEpsEff.NCols, myEpsEff.DataType)
        Copy.myEpsEff.Fill(myEpsEff)
        Copy.myPreSolution = New RealMatrix(myPreSolution.NRows, myPreSolution.NCols, myPreSolution.DataType)
        Copy.myPreSolution.Fill(myPreSolution)
        Copy.mySwitchTerms = New RealMatrix(mySwitchTerms.NRows, mySwitchTerms.NCols, mySwitchTerms.DataType)
        Copy.mySwitchTerms.Fill(mySwitchTerms)
        Copy.myIsolationTerms = New RealMatrix(myIsolationTerms.NRows, myIsolationTerms.NCols, myIsolationTerms.DataType)
        Copy.myIsolationTerms.Fill(myIsolationTerms)
    End Function
    Public ReadOnly Property Pointer() As Integer
        Get
            Return myPointer
        End Get
    End Property
    Public ReadOnly Property SIGN_TOL() As Double
        Get
            Return mySIGN_TOL
        End Get
    End Property
    Public ReadOnly Property EPS_TRACK_FREQ() As Double
        Get
            Return myEPS_TRACK_FREQ
        End Get
    End Property
    Public ReadOnly Property EPS_NUMBER_FREQ() As Integer
        Get
            Return myEPS_NUMBER_FREQ
        End Get
    End Property
    Public ReadOnly Property SecondtierCalibration() As Boolean
        Get
            Return mySecondtierCalibration
        End Get
    End Property
    Public ReadOnly Property FixtureLength1() As Double
        Get
            Return myFixtureLength1
        End Get
    End Property
    Public ReadOnly Property FixtureLength2() As Double
        Get
            Return myFixtureLength2
        End Get
    End Property
    Public ReadOnly Property EpsEffR() As Double
        Get
            Return myEpsEffR
        End Get
    End Property
    Public ReadOnly Property EpsEffI() As Double
        Get
            Return myEpsEffI
        End Get
    End Property
    Public ReadOnly Property ReferencePlaneTranslation() As Double
        Get
            Return myRefPlaneTranslation
        End Get
    End Property
    Public ReadOnly Property TurnOffInterpolation() As Boolean
        Get
            Return myTurnOffInterpolation
        End Get
    End Property
    ''' <summary>
    ''' Each read changes state. Rnd with a negative argument reseeds and returns a value fixed by
    ''' that argument. Feeding the result back gives a repeatable chain of names, and it also
    ''' reseeds every later Rnd call in the process.
    ''' </summary>
    Public ReadOnly Property GetRandomSeedName() As String
        Get
            ' Adding 0.1 before negating keeps the argument away from zero, which would return the
            ' last value instead of reseeding.
            myRandomSeed = Rnd(CSng(-(0.1 + myRandomSeed)))
            Return myRandomSeed.ToString()
        End Get
    End Property
    ''' <summary>
    ''' The setter replaces the whole array. It should have one entry per mechanism, because
    ''' IncrementPointer reads it in parallel with mySubIndex.
    ''' </summary>
    Public Property SubIndexCount() As Integer()
        Get
            Return mySubIndexCount
        End Get
        Set(ByVal value As Integer())
            mySubIndexCount = value
        End Set
    End Property
    Public Property ListOfNames() As String()
        Get
            Return myListOfNames
        End Get
        Set(ByVal value As String())
            myListOfNames = value
        End Set
    End Property
    Public Property ListOfdofs() As Double()
        Get
            Return myListOfdofs
        End Get
        Set(ByVal value As Double())
            myListOfdofs = value
        End Set
    End Property
    ''' <summary>
    ''' Reads or writes one entry of the dof array directly. The index is a zero-based mechanism
    ''' position from Index or AddName order.
    ''' </summary>
    Public Property Mechanismdof(ByVal Index As Integer) As Double
        Get
            Return myListOfdofs(Index)
        End Get
        Set(ByVal value As Double)
            myListOfdofs(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Default property, so list(2) returns the third mechanism's name.
    ''' </summary>
    Default Public ReadOnly Property MechanismName(ByVal Index As Integer) As String
        Get
            Return myListOfNames(Index)
        End Get
    End Property
    Public Property CalculateResidualYsMean() As Boolean
        Get
            Return myCalculateResidualYsMean
        End Get
        Set(ByVal value As Boolean)
            myCalculateResidualYsMean = value
        End Set
    End Property
    Public Property UseResidualYsMean() As Boolean
        Get
            Return myUseResidualYsMean
        End Get
        Set(ByVal value As Boolean)
            myUseResidualYsMean = value
        End Set
    End Property
    Public Property UseNominalResidualYsMean() As Boolean
        Get
            Return myUseNominalResidualYsMean
        End Get
        Set(ByVal value As Boolean)
            myUseNominalResidualYsMean = value
        End Set
    End Property
    ''' <summary>
    ''' Divides the accumulated sum by the run count. With nMonteCarlos=4, each matrix is multiplied
    ''' by 0.25. Call it once, after all runs have been added.
    ''' </summary>
    Public Sub ScaleResidualYsMean(ByVal nMonteCarlos As Integer)
        Dim myConstant As Double = 1.0 / nMonteCarlos
        For i As Integer = 0 To myResidualYsMean.Length - 1
            myResidualYsMean(i) = myConstant * myResidualYsMean(i)
        Next i
    End Sub
    ''' <summary>
    ''' Copies the mean into the caller's matrices with Fill. The caller's array needs at least as
    ''' many already-created elements as the stored sum.
    ''' </summary>
    Public Sub CopyResidualYsMean(ByRef ResidualYsMC() As ComplexMatrix)
        For i As Integer = 0 To myResidualYsMean.Length - 1
            ResidualYsMC(i).Fill(myResidualYsMean(i))
        Next i
    End Sub
    ''' <summary>
    ''' The first assignment sizes the store from value and fills it. Later assignments add
    ''' elementwise, so repeated sets build a sum across runs. Later arrays need at least as many
    ''' elements as the first.
    ''' </summary>
    Public WriteOnly Property ResidualYsMean() As ComplexMatrix()
        Set(ByVal value() As ComplexMatrix)
            If IsNothing(myResidualYsMean) Then
                ReDim myResidualYsMean(value.Length - 1)
                For i As Integer = 0 To myResidualYsMean.Length - 1
                    myResidualYsMean(i) = Nothing
                    myResidualYsMean(i).Fill(value(i))
                Next i
            Else
                For i As Integer = 0 To myResidualYsMean.Length - 1
                    myResidualYsMean(i) += value(i)
                Next i
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwrites the stored contents in place without resizing. The store must already exist from
    ''' an earlier ResidualYsMean assignment.
    ''' </summary>
    Public WriteOnly Property ReplaceResidualYsMean() As ComplexMatrix()
        Set(ByVal value() As ComplexMatrix)
            For i As Integer = 0 To myResidualYsMean.Length - 1
                myResidualYsMean(i).Fill(value(i))
            Next i
        End Set
    End Property
    Public ReadOnly Property MagnitudePhaseInterpolationIndex() As Integer
        Get
            Return myMagnitudePhaseInterpolationIndex
        End Get
    End Property
    Public Property TLCapacitance() As Double
        Get
            Return myTLCapacitance
        End Get
        Set(ByVal value As Double)
            myTLCapacitance = value
        End Set
    End Property
    ''' <summary>
    ''' Resets only the step counter. The mechanism position, sub-indices and before/after switch
    ''' keep their values.
    ''' </summary>
    Public Sub ResetPointer()
        myPointer = 0
    End Sub
    ''' <summary>
    ''' Advances one step and returns False when there is nothing left to step through. myPointer
    ''' simply counts the calls.
    ''' </summary>
    Public Function IncrementPointer() As Boolean
        myPointer += 1
        If myIsMonteCarloSimulation Then
            ' With no mechanisms added, Monte Carlo stepping stops immediately.
            If IsNothing(mySubIndex) Then Return False
            ' Every sub-index advances and wraps at its count. With a count of 3, starting from
            ' AddName's -1, the sequence is 0, 1, 2, 0. A count of 0 keeps it at 0.
            For iField As Integer = 0 To mySubIndex.GetLength(0) - 1
                mySubIndex(iField) += 1
                If mySubIndex(iField) >= mySubIndexCount(iField) Then mySubIndex(iField) = 0
            Next iField
            ' Flipping makes successive Monte Carlo steps alternate between after (1) and before
            ' (-1) once InitializeFlag has set the switch.
            If myBeforeAfterSwitch <> 0 Then myBeforeAfterSwitch = -myBeforeAfterSwitch
            If myBeforeAfterSwitchLock Then myBeforeAfterSwitch = 0
            Return True
        Else
            ' Non-Monte Carlo mode perturbs one mechanism at a time. The previous one is cleared
            ' before moving on, so with names A and B the calls give A, then B, then False with
            ' both cleared.
            If myIterationPointer >= 0 Then myIsPerturbed(myIterationPointer) = False
            myIterationPointer += 1
            If myIterationPointer >= myListOfNames.GetLength(0) Then Return False
            myIsPerturbed(myIterationPointer) = True
            ' A mechanism whose value is forced by the calibration engine is stepped over without
            ' being marked as perturbed.
            If myCalibrationEngineWillForceValues And myAllowForceNewValue(myIterationPointer) Then
                myIsPerturbed(myIterationPointer) = False
            End If
            ' Two reserved names set the switch. Any other mechanism resets it to 0.
            Select Case myListOfNames(myIterationPointer)
                Case "AfterCalibration"
                    myBeforeAfterSwitch = 1
                Case "BeforeCalibration"
                    myBeforeAfterSwitch = -1
                Case Else
                    myBeforeAfterSwitch = 0
            End Select
            ' The lock overrides whatever the name selected.
            If myBeforeAfterSwitchLock Then myBeforeAfterSwitch = 0
            Return True
        End If
    End Function
    ''' <summary>
    ''' Appends a mechanism to every parallel array. Set CalibrationEngineWillForceValues before
    ''' calling, because the initial perturbed flag is computed from it here.
    ''' </summary>
    Public Sub AddName(ByVal newMechName As String, Optional ByVal AllowForceNewValue As Boolean = False, Optional ByVal SubIndexCount As Integer = 0, Optional ByVal NewValue As Double = 0.0, Optional ByVal DistributionLimit As Double = 1.0E-24, Optional ByVal dof As Double = 0.0)
        ' A zero distribution limit with no forcing allowed means the mechanism could never vary,
        ' so it is not added at all.
        If DistributionLimit = 0.0 And Not AllowForceNewValue Then Exit Sub
        Dim i As Integer
        If myListOfNames Is Nothing Then
            i = 0
            ReDim myListOfNames(0)
            ReDim myIsPerturbed(0)
            ReDim mySubIndex(0)
            ReDim mySubIndexCount(0)
            ReDim myAllowForceNewValue(0)
            ReDim myForceNewValue(0)
            ReDim myNewValue(0)
            ReDim myDistributionLimit(0)
            ReDim myListOfdofs(0)
        Else
            ' A duplicate name is never added twice. The first registration wins, and a mismatch
            ' in AllowForceNewValue or SubIndexCount only raises a warning box.
            If Index(newMechName) >= 0 Then
                If myAllowForceNewValue(Index(newMechName)) <> AllowForceNewValue Then
                    MsgBox("Mechanism " & newMechName & " assigned two different values of AllowForceNewValue.", MsgBoxStyle.Exclamation, "Building Mechanism List")
                End If
                If mySubIndexCount(Index(newMechName)) <> SubIndexCount Then
                    MsgBox("Mechanism " & newMechName & " assigned two different values of SubIndexCount.", MsgBoxStyle.Exclamation, "Building Mechanism List")
                End If
                Exit Sub
            Else
                i = myListOfNames.GetLength(0)
                ' ReDim Preserve grows all nine arrays to the same new length so their indices
                ' stay aligned.
                ReDim Preserve myListOfNames(i), myIsPerturbed(i), mySubIndex(i), mySubIndexCount(i), myAllowForceNewValue(i), myForceNewValue(i), myNewValue(i), myDistributionLimit(i), myListOfdofs(i)
            End If
        End If
        myListOfNames(i) = newMechName
        ' In Monte Carlo mode every mechanism starts perturbed unless it is both forceable and the
        ' engine forces values. Outside Monte Carlo it starts unperturbed and IncrementPointer
        ' sets the flags.
        myIsPerturbed(i) = myIsMonteCarloSimulation And Not (myCalibrationEngineWillForceValues And AllowForceNewValue) ' only allow perturbation during MonteCarlo simulations, and no perturbation for forced values
        mySubIndex(i) = 0
        mySubIndexCount(i) = SubIndexCount
        ' In Monte Carlo mode the sub-index starts at -1 so the first IncrementPointer brings it
        ' to 0.
        If myIsMonteCarloSimulation Then mySubIndex(i) = -1
        myAllowForceNewValue(i) = AllowForceNewValue
        myForceNewValue(i) = False
        myNewValue(i) = NewValue
        myDistributionLimit(i) = DistributionLimit
        myListOfdofs(i) = dof
    End Sub
    ''' <summary>
    ''' The getter returns the live matrix, so caller edits change internal state. The setter copies
    ''' into the existing matrix with Fill and keeps its identity.
    ''' </summary>
    Public Property PreSolution() As RealMatrix
        Get
            Return myPreSolution
        End Get
        Set(ByVal value As RealMatrix)
            myPreSolution.Fill(value)
        End Set
    End Property
    ''' <summary>
    ''' Gives the S-matrix at row i, sized by the presolution's port count. The setter writes it
    ''' back into that row.
    ''' </summary>
    Public Property PreSolution_SMatrix(ByVal i As Integer) As ComplexMatrix
        Get
            Dim myType As Integer = myPreSolution.NPorts
            Dim newSMatrix_i As New ComplexMatrix(myType, myType)
            newSMatrix_i = myPreSolution.SMatrix(i)
            Return newSMatrix_i
        End Get
        Set(ByVal value As ComplexMatrix)
            myPreSolution.SMatrix(i) = value
        End Set
    End Property
    Public Property EpsEff() As RealMatrix
        Get
            Return myEpsEff
        End Get
        Set(ByVal value As RealMatrix)
            ' The table is resized to the incoming row count, and only its first three columns are
            ' copied.
            myEpsEff.ReDimension(value.NRows, 3)
            myEpsEff.Vector(1) = value.Vector(1)
            myEpsEff.Vector(2) = value.Vector(2)
            myEpsEff.Vector(3) = value.Vector(3)
        End Set
    End Property
    ''' <summary>
    ''' Indices arrive as Object and are converted with CInt, so a value like 2.5 rounds to the
    ''' nearest even integer, and a non-numeric value throws.
    ''' </summary>
    Public Property EpsEff(ByVal i As Object, ByVal j As Object) As Double
        Get
            Return myEpsEff(CInt(i), CInt(j))
        End Get
        Set(ByVal value As Double)
            myEpsEff(CInt(i), CInt(j)) = value
        End Set
    End Property
    Public ReadOnly Property PreSolution_Cashed() As RealMatrix
        Get
            Return myPreSolution_Cashed
        End Get
    End Property
    Public ReadOnly Property EpsEff_Cashed() As RealMatrix
        Get
            Return myEpsEff_Cashed
        End Get
    End Property
    Public Property SwitchTerms() As RealMatrix
        Get
            Return mySwitchTerms
        End Get
        Set(ByVal value As RealMatrix)
            mySwitchTerms.Fill(value)
        End Set
    End Property
    Public Property IsolationTerms() As RealMatrix
        Get
            Return myIsolationTerms
        End Get
        Set(ByVal value As RealMatrix)
            myIsolationTerms.Fill(value)
        End Set
    End Property
    ''' <summary>
    ''' Snapshots the current state so a perturbed run can be undone by RefreshValuesFromCash.
    ''' The matrices and NewValue are copied into fresh arrays, so later edits to them leave the
    ''' snapshot unchanged.
    ''' </summary>
    Public Sub StoreValuesToCash()
        ' The snapshot starts as a 1x1 matrix, so it must be resized before the columns are
        ' assigned.
        myEpsEff_Cashed.ReDimension(myEpsEff.NRows, 3)
        myEpsEff_Cashed.Vector(1) = myEpsEff.Vector(1)
        myEpsEff_Cashed.Vector(2) = myEpsEff.Vector(2)
        myEpsEff_Cashed.Vector(3) = myEpsEff.Vector(3)
        myPreSolution_Cashed.Fill(myPreSolution)
        mySwitchTerms_Cashed.Fill(mySwitchTerms)
        myIsolationTerms_Cashed.Fill(myIsolationTerms)
        ' With no mechanisms added, any earlier NewValue snapshot is left as it was.
        If Not myNewValue Is Nothing Then
            myNewValue_Cashed = New Double(myNewValue.GetLength(0) - 1) {}
            For i As Integer = 0 To myNewValue.GetLength(0) - 1
                myNewValue_Cashed(i) = myNewValue(i)
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Restores the working state from the last StoreValuesToCash. The permittivity table is not
    ''' resized here, so it should still match the snapshot's row count.
    ''' </summary>
    Public Sub RefreshValuesFromCash()
        myEpsEff.Vector(1) = myEpsEff_Cashed.Vector(1)
        myEpsEff.Vector(2) = myEpsEff_Cashed.Vector(2)
        myEpsEff.Vector(3) = myEpsEff_Cashed.Vector(3)
        myPreSolution.Fill(myPreSolution_Cashed)
        mySwitchTerms.Fill(mySwitchTerms_Cashed)
        myIsolationTerms.Fill(myIsolationTerms_Cashed)
        If Not myNewValue_Cashed Is Nothing Then
            ' The loop runs over the current NewValue length, so mechanisms should not be added
            ' between storing and restoring.
            For i As Integer = 0 To myNewValue.GetLength(0) - 1
                myNewValue(i) = myNewValue_Cashed(i)
            Next i
        End If
    End Sub
    Public Property DLLPath() As String
        Get
            Return myDLLPath
        End Get
        Set(ByVal value As String)
            myDLLPath = value
        End Set
    End Property
    ''' <summary>
    ''' Clearing the flag in Monte Carlo mode, with no lock and a zero switch, starts the switch at
    ''' 1. Later IncrementPointer calls then alternate it: -1, 1, -1.
    ''' </summary>
    Public Property InitializeFlag() As Boolean
        Get
            Return myInitializeFlag
        End Get
        Set(ByVal value As Boolean)
            myInitializeFlag = value
            If Not myInitializeFlag And Not myBeforeAfterSwitchLock And myIsMonteCarloSimulation And myBeforeAfterSwitch = 0 Then myBeforeAfterSwitch = 1
        End Set
    End Property
    Public Property PreSolutionFlag() As Boolean
        Get
            Return myPreSolutionFlag
        End Get
        Set(ByVal value As Boolean)
            myPreSolutionFlag = value
        End Set
    End Property
    Public Property ErrorReport() As String
        Get
            Return myErrorList
        End Get
        Set(ByVal value As String)
            ' Assignments append rather than replace, and each message is prefixed with CRLF. So
            ' after one message the report reads CRLF followed by that message.
            myErrorList &= vbCrLf & value
        End Set
    End Property
    Public Property FatalError() As Boolean
        Get
            Return myFatalError
        End Get
        Set(ByVal value As Boolean)
            myFatalError = value
        End Set
    End Property
    Public ReadOnly Property ExperimentName() As String
        Get
            Return myExperimentName
        End Get
    End Property
    Public ReadOnly Property BeforeAfterSwitch() As Integer
        Get
            Return myBeforeAfterSwitch
        End Get
    End Property
    ''' <summary>
    ''' While set, IncrementPointer forces the switch to 0 and InitializeFlag will not start it.
    ''' </summary>
    Public WriteOnly Property BeforeAfterSwitchLock() As Boolean
        Set(ByVal value As Boolean)
            myBeforeAfterSwitchLock = value
        End Set
    End Property
    Public ReadOnly Property IsMonteCarloSimulation() As Boolean
        Get
            Return myIsMonteCarloSimulation
        End Get
    End Property
    Public Property SP1() As String
        Get
            Return mySP1_FileName
        End Get
        Set(ByVal value As String)
            mySP1_FileName = value
        End Set
    End Property
    Public Property SP2() As String
        Get
            Return mySP2_FileName
        End Get
        Set(ByVal value As String)
            mySP2_FileName = value
        End Set
    End Property
    Public ReadOnly Property FrequencyList() As RealMatrix
        Get
            Return myFrequencyList
        End Get
    End Property
    Public Property TimeList() As RealMatrix
        Get
            Return myTimeList
        End Get
        Set(ByVal value As RealMatrix)
            ' Stored as a single column with its own storage, resized to the input's row count
            ' before the copy.
            myTimeList.ReDimension(value.NRows, 1)
            myTimeList.Fill(value)
        End Set
    End Property
    Public Property NewValue(ByVal Index As Integer) As Double
        Get
            Return myNewValue(Index)
        End Get
        Set(ByVal value As Double)
            myNewValue(Index) = value
        End Set
    End Property
    Public ReadOnly Property NewValue() As Double()
        Get
            Return myNewValue
        End Get
    End Property
    Public ReadOnly Property DistributionLimit() As Double()
        Get
            Return myDistributionLimit
        End Get
    End Property
    Public ReadOnly Property dof(ByVal Index As Integer) As Double
        Get
            Return myListOfdofs(Index)
        End Get
    End Property
    Public ReadOnly Property dof() As Double()
        Get
            Return myListOfdofs
        End Get
    End Property
    Public Property SubIndex(ByVal Index As Integer) As Integer
        Get
            Return mySubIndex(Index)
        End Get
        Set(ByVal value As Integer)
            mySubIndex(Index) = value
        End Set
    End Property
    Public WriteOnly Property CalibrationEngineWillForceValues() As Boolean
        Set(ByVal value As Boolean)
            myCalibrationEngineWillForceValues = value
        End Set
    End Property
    Public ReadOnly Property ForceNewValue(ByVal Index As Integer) As Boolean
        Get
            Return myForceNewValue(Index)
        End Get
    End Property
    Public ReadOnly Property AllowForceNewValue() As Boolean()
        Get
            Return myAllowForceNewValue
        End Get
    End Property
    ''' <summary>
    ''' The setter swaps in the caller's array itself. Its length should match the mechanism count
    ''' for index lookups to line up.
    ''' </summary>
    Public Property ForceNewValue() As Boolean()
        Get
            Return myForceNewValue
        End Get
        Set(ByVal value() As Boolean)
            myForceNewValue = value
        End Set
    End Property
    Public Property IsPerturbed(ByVal Index As Integer) As Boolean
        Get
            Return myIsPerturbed(Index)
        End Get
        Set(ByVal value As Boolean)
            myIsPerturbed(Index) = value
        End Set
    End Property
    Public Property SaveDirectory() As String
        Get
            Return mySaveDirectory
        End Get
        Set(ByVal value As String)
            mySaveDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' Scans every name and keeps the last match. It returns -1 when the name is absent or no
    ''' mechanisms exist. AddName prevents duplicates, so the last match is the only one.
    ''' </summary>
    Public Function Index(ByVal MechName As String) As Integer
        Dim i As Integer = -1
        If myListOfNames Is Nothing Then Return i
        For j As Integer = 0 To myListOfNames.GetLength(0) - 1
            If MechName = myListOfNames(j) Then i = j
        Next j
        Return i
    End Function
    Public Function Clone() As Object Implements ICloneable.Clone
        ' Overrides ICloneable.Clone Method
        Dim buffer As New MemoryStream()
        ' A serialize/deserialize round trip through memory gives a full deep copy, including the
        ' mechanism arrays and snapshots, unlike Copy.
        Dim bformatter As New BinaryFormatter()
        bformatter.Serialize(buffer, Me)
        ' The stream must be rewound to the start before it can be deserialized.
        buffer.Seek(0, SeekOrigin.Begin)
        Return bformatter.Deserialize(buffer)
    End Function
End Class
