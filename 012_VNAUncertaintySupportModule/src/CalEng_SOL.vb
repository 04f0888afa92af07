' Calibrates a single port by fitting, at each frequency, an error two-port from the measured and
' defined reflections of three or more port-1 terminations. The shared properties report the
' algorithm's requirements to the caller. RunCalibration gathers the standards into complex
' matrices, transposes them so each frequency's readings form one column, and passes each column
' pair to Unterm for a least-squares solve. The fitted S11, S22 and transmission term go into
' MechanismList1.PreSolution as a nine-column two-port table. When not initializing, the earlier
' PreSolution decides the sign of the transmission square root.
Imports Complex_Number_Class

<Serializable()> _
Public Class CalEng_SOL
    Inherits CalibrationEngine

    Public Shared ReadOnly Property Description() As String()
        Get
            Return {"A one-port SOL calibration algorithm. You need at least three one-port standards on port 1. The three one-port standards must be well separated on the Smith Chart at all frequencies, or you must add additional one-port standards until at least three of the one-port standards are well separated at every frequency. This algorithm uses a least-squares fit on each port using the one-port standards on port 1.", "", "Written by Alex Sample"}
        End Get
    End Property

    Public Shared ReadOnly Property StandardTypes() As String()
        Get
            ' This string must match the type test in RunCalibration exactly, or standards of this
            ' type are neither counted nor used.
            Return {"Termination on port 1"}
        End Get
    End Property

    Public Shared ReadOnly Property LengthNeeded() As Boolean()
        Get
            Return {False}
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
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Empty; the engine holds nothing that needs releasing.
    ''' </summary>
    Public Sub CloseEngine()

    End Sub

    Public Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, _
                              ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList)
        Dim CalibrationStandardCount As Integer = 0
        Dim S_Thru As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        S_Thru.Vector(1) = MechanismList1.FrequencyList
        S_Thru.InitializeAsSParams()
        Dim standardCount As Integer = 0
        ' This first pass only counts usable standards so the matrices can be sized. The second
        ' pass skips the same entries, so CalibrationStandardCount ends equal to standardCount.
        For calCount As Integer = 1 To myCalibrationModels.Count
            Dim calibrationStandardType As String = myCalibrationStdTypes(calCount - 1)
            If calibrationStandardType = "Termination on port 1" Then
                If Not myIgnoreCalibrationModels(calCount - 1) Then
                    standardCount += 1
                End If
            End If
        Next
        ' With fewer than three standards the normal matrix in Unterm is singular, so the run
        ' stops here with FatalError set.
        If standardCount < 3 Then
            MsgBox("Error: Fewer than three terminations with correct type in one-port calibration.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CalEng_SOL:RunCalibration")
            MechanismList1.ErrorReport = "Error: Fewer than three terminations with correct type in one-port calibration."
            MechanismList1.FatalError = True
            Exit Sub
        End If
        ' Rows are frequencies and each column is one standard: Cal holds defined reflections, Act
        ' holds measured ones.
        Dim S11_Thru_Port1_Cal As New ComplexMatrix(MechanismList1.FrequencyList.NRows, standardCount)
        Dim S11_Thru_Port1_Act As New ComplexMatrix(MechanismList1.FrequencyList.NRows, standardCount)
        For calCount As Integer = 1 To myCalibrationModels.Count
            If Not myIgnoreCalibrationModels(calCount - 1) Then
                Dim calibrationStandardType As String = myCalibrationStdTypes(calCount - 1)
                Dim thisStandard As RealMatrix
                If calibrationStandardType = "Termination on port 1" Then
                    CalibrationStandardCount += 1
                    thisStandard = EquivalentDefinition(myCalibrationModels(calCount - 1), MechanismList1, -1, -1)
                    ' Columns 2 and 3 of a standard's table are the real and imaginary parts of
                    ' S11, combined here into one complex vector.
                    S11_Thru_Port1_Cal.Vector(CalibrationStandardCount) = thisStandard.Vector(2) + toComplex(0, 1) * thisStandard.Vector(3)
                    thisStandard = myCalibrationMeasurements(calCount - 1).getSParams(MechanismList1)
                    S11_Thru_Port1_Act.Vector(CalibrationStandardCount) = thisStandard.Vector(2) + toComplex(0, 1) * thisStandard.Vector(3)
                End If
            End If
        Next
        Dim S11_Thru_Port1_Cal_Transpose As New ComplexMatrix(standardCount, MechanismList1.FrequencyList.NRows)
        Dim S11_Thru_Port1_Act_Transpose As New ComplexMatrix(standardCount, MechanismList1.FrequencyList.NRows)
        ' After transposing, Vector(k) is the column of every standard's reading at frequency k,
        ' which is the shape Unterm expects.
        S11_Thru_Port1_Cal_Transpose = Transpose(S11_Thru_Port1_Cal)
        S11_Thru_Port1_Act_Transpose = Transpose(S11_Thru_Port1_Act)
        Dim S_C_Thru As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")
        ' The previous solution is only read by the sign test below, when InitializeFlag is false.
        S_C_Thru = MechanismList1.PreSolution
        Dim S_C_Thru_New As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        S_C_Thru_New.Vector(1) = MechanismList1.FrequencyList
        For calCount As Integer = 1 To MechanismList1.FrequencyList.NRows
            Dim S11_Temp As New Complex(0, 0)
            Dim S22_Temp As New Complex(0, 0)
            Dim S21S12_Temp As New Complex(0, 0)
            'Get an SOLT from only one port:
            Unterm(S11_Temp, S22_Temp, S21S12_Temp, S11_Thru_Port1_Act_Transpose.Vector(calCount), S11_Thru_Port1_Cal_Transpose.Vector(calCount))
            ' Unterm returns Ds as the determinant S11*S22 - S21*S12, so this recovers S21*S12 and
            ' takes its root, giving S21 = S12; the root's sign is still undecided.
            S21S12_Temp = Sqrt(S11_Temp * S22_Temp - S21S12_Temp)
            'Place the undissipative solution:
            If MechanismList1.InitializeFlag Then
                If MechanismList1.FixtureLength1 > 0 Then
                    Dim phase_difference As Double = Arg(S21S12_Temp)
                    ' Expected phase of the fixture delay: frequency times 1e9 and length times
                    ' 0.01, divided by the speed of light in m/s.
                    Dim delay_phase_difference As Double = -2 * Math.PI * MechanismList1.FrequencyList(calCount, 1) * 1000000000 * MechanismList1.FixtureLength1 * 0.01 / 299792458.0
                    ' The phase gap in units of pi is rounded to the nearest integer, and an odd
                    ' result negates the root. For example, a gap of 0.9 pi rounds to 1 and flips,
                    ' while 0.3 pi rounds to 0 and stays.
                    If Math.Abs(CType((phase_difference - delay_phase_difference) / Math.PI, Int64)) Mod 2 = 1 Then S21S12_Temp = -S21S12_Temp
                End If
            Else
                ' The root is kept on the side of the previous S21 in columns 4 and 5. A negative
                ' real part of their ratio means they are over 90 degrees apart, so the root is
                ' negated.
                If (S21S12_Temp / toComplex(S_C_Thru(calCount, 4), S_C_Thru(calCount, 5))).Re < 0 Then S21S12_Temp = -S21S12_Temp
            End If
            ' Columns follow the .s2p order: frequency, then S11, S21, S12, S22 as real/imaginary
            ' pairs, with S21 and S12 given the same root.
            S_C_Thru_New(calCount, 2) = S11_Temp.Re
            S_C_Thru_New(calCount, 3) = S11_Temp.Im
            S_C_Thru_New(calCount, 4) = S21S12_Temp.Re
            S_C_Thru_New(calCount, 5) = S21S12_Temp.Im
            S_C_Thru_New(calCount, 6) = S21S12_Temp.Re
            S_C_Thru_New(calCount, 7) = S21S12_Temp.Im
            S_C_Thru_New(calCount, 8) = S22_Temp.Re
            S_C_Thru_New(calCount, 9) = S22_Temp.Im
        Next
        MechanismList1.PreSolution = S_C_Thru_New
    End Sub

    ''' <summary>
    ''' Fits Gin = S11 + Gin*GL*S22 - GL*Ds with one row per standard, where G_in is the measured
    ''' and G_L the defined reflection. Three unknowns need at least three rows, and extra rows are
    ''' combined by least squares.
    ''' </summary>
    Private Sub Unterm(ByRef S11 As Complex, ByRef S22 As Complex, ByRef Ds As Complex, _
                       ByVal G_in As ComplexMatrix, ByVal G_L As ComplexMatrix)
        Dim G_Mat As New ComplexMatrix(G_in.NRows, 3)
        Dim Beta_Vec As New ComplexMatrix(G_in.NRows, 1)
        For count As Integer = 1 To G_in.NRows
            Beta_Vec.Element(count, 1) = -G_in.Element(count, 1)
            G_Mat.Element(count, 1) = toComplex(-1, 0)
            G_Mat.Element(count, 2) = -G_in.Element(count, 1) * G_L.Element(count, 1)
            G_Mat.Element(count, 3) = G_L.Element(count, 1)
        Next
        Dim Alpha_Vec_H As New ComplexMatrix(3, 1)
        Dim G_MatCT As New ComplexMatrix(3, G_in.NRows)
        G_MatCT = ConjTranspose(G_Mat)
        ' Solves the normal equations (A^H A)^-1 A^H b. The 3x3 product is singular when the rows
        ' are not independent, for example when two of three standards are identical.
        Alpha_Vec_H = (G_MatCT * G_Mat) ^ -1 * (G_MatCT * Beta_Vec)               '&& ((G_Mat'*G_Mat)\G_Mat')*Beta_Vec;
        S11 = Alpha_Vec_H.Element(1, 1)
        S22 = Alpha_Vec_H.Element(2, 1)
        Ds = Alpha_Vec_H.Element(3, 1)
    End Sub

    ''' <summary>
    ''' Empty, since MenuNeeded reports that no menu is used.
    ''' </summary>
    Public Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As MechanismList)


    End Sub
End Class
