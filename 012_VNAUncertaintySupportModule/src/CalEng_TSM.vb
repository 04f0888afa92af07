Imports Complex_Number_Class
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.Optimization

''' <summary>
''' Two-port calibration that fits the error boxes of both ports to every standard at once, by
''' Levenberg-Marquardt, one frequency at a time. The switch-term-corrected measurements are compared
''' with the definitions embedded in the error model: the port-1 box (SE11, SE33, SE13 = SE31), the
''' port-2 box (SE22, SE44) and the two transmission terms SE24 and SE42, as the 4x4 error box in
''' MechanismList1.PreSolution holds them.
''' </summary>
<Serializable()> _
Public Class CalEng_TSM
    Inherits CalibrationEngine : Implements CalibrationEngine1

    Public Shared ReadOnly Property Description() As String()
        Get
            Return {"The Levenberg-Marquardt calibration algorithm fits the eight-term error model of a two-port analyzer to all of the calibration standards at once, by a nonlinear least-squares (Levenberg-Marquardt) fit at each frequency. It starts from the previous solution, so it works with any set of standards that determines the error model, for example a thru, a short and a match (TSM) on each port.", _
                    "", _
                    "Thrus and fully known two ports are fitted on all four S-parameters; terminations (S21=S12=0) only on their reflection coefficients. All of the standards must be fully defined."}
        End Get
    End Property

    Public Shared ReadOnly Property StandardTypes() As String()
        Get
            ' Matched literally in RunCalibration.
            Return {"Thru", "Termination (S21=S12=0)", "Fully known two port"}
        End Get
    End Property

    Public Shared ReadOnly Property LengthNeeded() As Boolean()
        Get
            Return {False, False, False}
        End Get
    End Property

    Public Shared ReadOnly Property MenuNeeded() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property WillForceValues() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property AlgorithmIsMultiport() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property AlgorithIsWaveRepresentation() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared ReadOnly Property AlgorithmIsOneport() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Sub CloseEngine() Implements CalibrationEngine1.CloseEngine
    End Sub

    Public Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As MechanismList) Implements CalibrationEngine1.InitializeMenu
    End Sub

    Public Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList) Implements CalibrationEngine1.RunCalibration
        Dim NFreq As Integer = MechanismList1.FrequencyList.NRows
        ' Definitions and switch-term-corrected measurements of the standards used, with their kind.
        Dim Definitions As New List(Of RealMatrix), Measurements As New List(Of RealMatrix), IsTwoPort As New List(Of Boolean)
        For myStd As Integer = 1 To myCalibrationModels.Count
            If Not myIgnoreCalibrationModels(myStd - 1) Then
                Select Case myCalibrationStdTypes(myStd - 1)
                    Case "Thru", "Termination (S21=S12=0)", "Fully known two port"
                        Definitions.Add(EquivalentDefinition(myCalibrationModels(myStd - 1), MechanismList1, -1, -1))
                        Dim Raw As RealMatrix = myCalibrationMeasurements(myStd - 1).getSParams(MechanismList1)
                        Measurements.Add(Raw.SwitchTermCorrection(Raw, MechanismList1))
                        IsTwoPort.Add(myCalibrationStdTypes(myStd - 1) <> "Termination (S21=S12=0)")
                End Select
            End If
        Next
        Dim NEquations As Integer = 0
        For Each TwoPort As Boolean In IsTwoPort
            NEquations += If(TwoPort, 8, 4)
        Next
        ' Seven complex unknowns: fourteen real ones.
        If NEquations < 14 Then
            MechanismList1.ErrorReport = "CalEng_TSM: not enough standards to determine the error model."
            MechanismList1.FatalError = True
            Exit Sub
        End If
        Dim Solution As New RealMatrix(NFreq, 33, ".s4p")
        Solution.Vector(1) = MechanismList1.FrequencyList
        Dim Minimizer As New LevenbergMarquardtMinimizer(0.001, 1.0E-15, 1.0E-15, 1.0E-15, 1000)
        For myFrequency As Integer = 1 To NFreq
            Dim Observed As Vector(Of Double) = Vector(Of Double).Build.Dense(NEquations)
            Dim k As Integer = 0
            For i As Integer = 0 To Measurements.Count - 1
                For Each col As Integer In If(IsTwoPort(i), {2, 3, 4, 5, 6, 7, 8, 9}, {2, 3, 8, 9})
                    Observed(k) = Measurements(i)(myFrequency, col) : k += 1
                Next
            Next
            Dim f As Integer = myFrequency
            Dim Model As Func(Of Vector(Of Double), Vector(Of Double), Vector(Of Double)) = _
                Function(p As Vector(Of Double), x As Vector(Of Double)) EmbedStandards(p, Definitions, IsTwoPort, f, NEquations)
            Dim Objective As IObjectiveModel = ObjectiveFunction.NonlinearModel(Model, Vector(Of Double).Build.Dense(NEquations, Function(i) i), Observed)
            ' The fit starts from the previous error box (an ideal one before the first run).
            Dim PreSE As ComplexMatrix = MechanismList1.PreSolution_SMatrix(myFrequency)
            Dim Start As Vector(Of Double) = ToParameters(PreSE)
            Dim Result As NonlinearMinimizationResult = Minimizer.FindMinimum(Objective, Start)
            Dim SE As ComplexMatrix = ToErrorBox(Result.MinimizingPoint)
            ' SE13 = SE31 is a square root: keep its sign next to the previous one (SE24 and SE42 follow it).
            If (SE(1, 3) / PreSE(1, 3)).Re < 0 Then
                SE(1, 3) = -SE(1, 3) : SE(3, 1) = -SE(3, 1) : SE(2, 4) = -SE(2, 4) : SE(4, 2) = -SE(4, 2)
            End If
            Solution.SMatrix(myFrequency) = SE
        Next
        MechanismList1.PreSolution = Solution
    End Sub

    ''' <summary>
    ''' Parameters: re/im of SE11, SE33, SE13, SE22, SE44, SE24, SE42.
    ''' </summary>
    Private Shared ReadOnly Terms As Integer(,) = {{1, 1}, {3, 3}, {1, 3}, {2, 2}, {4, 4}, {2, 4}, {4, 2}}

    Private Shared Function ToParameters(ByVal SE As ComplexMatrix) As Vector(Of Double)
        Dim p As Vector(Of Double) = Vector(Of Double).Build.Dense(14)
        For t As Integer = 0 To 6
            p(2 * t) = SE(Terms(t, 0), Terms(t, 1)).Re
            p(2 * t + 1) = SE(Terms(t, 0), Terms(t, 1)).Im
        Next
        Return p
    End Function

    Private Shared Function ToErrorBox(ByVal p As Vector(Of Double)) As ComplexMatrix
        Dim SE As New ComplexMatrix(4, 4)
        SE.Fill(0.0)
        For t As Integer = 0 To 6
            SE(Terms(t, 0), Terms(t, 1)) = New Complex(p(2 * t), p(2 * t + 1))
        Next
        SE(3, 1) = SE(1, 3)
        Return SE
    End Function

    ''' <summary>
    ''' The raw S-parameters each standard's definition gives through the error boxes p, stacked like
    ''' like the measurements (re/im of S11, S21, S12, S22 for two ports, S11 and S22 for terminations).
    ''' </summary>
    Private Shared Function EmbedStandards(ByVal p As Vector(Of Double), ByVal Definitions As List(Of RealMatrix), ByVal IsTwoPort As List(Of Boolean), ByVal f As Integer, ByVal NEquations As Integer) As Vector(Of Double)
        Dim e00 As New Complex(p(0), p(1)), e11 As New Complex(p(2), p(3)), t1 As New Complex(p(4), p(5))
        Dim e33 As New Complex(p(6), p(7)), e22 As New Complex(p(8), p(9)), a As New Complex(p(10), p(11)), b As New Complex(p(12), p(13))
        Dim Y As Vector(Of Double) = Vector(Of Double).Build.Dense(NEquations)
        Dim k As Integer = 0
        For i As Integer = 0 To Definitions.Count - 1
            Dim S As ComplexMatrix = Definitions(i).SMatrix(f)
            Dim Delta As Complex = S(1, 1) * S(2, 2) - S(1, 2) * S(2, 1)
            Dim D As Complex = (1 - S(1, 1) * e11) * (1 - S(2, 2) * e22) - S(1, 2) * S(2, 1) * e11 * e22
            Dim Raw11 As Complex = e00 + t1 * t1 * (S(1, 1) - e22 * Delta) / D
            Dim Raw22 As Complex = e33 + a * b * (S(2, 2) - e11 * Delta) / D
            If IsTwoPort(i) Then
                Dim Raw21 As Complex = a * t1 * S(2, 1) / D
                Dim Raw12 As Complex = t1 * b * S(1, 2) / D
                For Each c As Complex In {Raw11, Raw21, Raw12, Raw22}
                    Y(k) = c.Re : Y(k + 1) = c.Im : k += 2
                Next
            Else
                For Each c As Complex In {Raw11, Raw22}
                    Y(k) = c.Re : Y(k + 1) = c.Im : k += 2
                Next
            End If
        Next
        Return Y
    End Function
End Class
