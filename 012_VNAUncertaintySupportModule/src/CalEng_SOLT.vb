' Calibrates a two-port network analyser with the SOLT method. For every frequency it fits each
' port's error terms to the termination standards by least squares, then uses the thru-type
' standards to set how transmission tracking is split between the two directions. RunCalibration
' first counts the standards and sizes its arrays, then gathers defined and switch-term-corrected
' measured data. Next, for each frequency, it calls Unterm once per port and chooses square-root
' signs. It writes a 16-value solution file and reads it back into MechanismList1.PreSolution.
' PreSolution must already hold data before the call, because its values decide the root signs
' here.
Imports Complex_Number_Class.modComplexFunctions
Imports System.IO
Imports Complex_Number_Class
''' <summary>
''' Every step in RunCalibration looks up myCalibrationModels, myCalibrationStdTypes,
''' myIgnoreCalibrationModels and myCalibrationMeasurements by the same index myStd - 1, so these
''' four inherited lists must stay aligned entry for entry.
''' </summary>
<Serializable()> Public Class CalEng_SOLT : Inherits CalibrationEngine


    ''' <summary>
    ''' Returns the description of the calibration algorithm
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared ReadOnly Property Description() As String()
        Get
            Return {("The SOLT calibration algorithm is very simple and extremely robust. You need at least three one-port standards on each port, and a " & _
            "thru connection. The three one-port standards must be well separated on the Smith Chart at all frequencies, or you " & _
            "must add additional one-port standards until at least three of the one-port standards are well separated at every " & _
            "frequency. This algorithm uses a least-squares fit on each port using the one-port standards, followed by a determination " & _
            "of the thru parameters based on the thru connection.  The one-port standards must come in pairs, with one one-port " & _
            "standard on each port."), _
            "", _
            ("If you use only thru standards, the thru will be used to set the transmission tracking, and must be fully defined. If you use a " & _
            "reciprocal thru, or a combination of reciprocal thrus and regular thrus, the transmission tracking terms will be " & _
            "determined from the termination standards. The thrus and reciprocal thrus will only be used to adjust the ratio of " & _
            "the forward and reverse transmission tracking terms. If you use Attenuator (S21 only) or Attenuator (S12 only), only " & _
            "the forward or reverse transmission through the attenuator will be used. These attenuator standards can be used when " & _
            "you amplify the signal going in one direction only, and cannot measure transmission throught the attenuator in the other " & _
            "direction."), _
             "", _
            "Written by Jane Doe"}
        End Get
    End Property
    ''' <summary>
    ''' Returns a list of the standard types used in this calibration
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property StandardTypes() As String()
        Get
            ' RunCalibration matches these strings literally in its Select Case blocks. If an
            ' entry is renamed here but not there, standards of that type fall into Case Else and
            ' are skipped.
            Return {"Thru", _
            "Termination (S21=S12=0)", _
            "Isolation standard", _
            "Switch terms", _
            "Reciprocal thru", _
            "Attenuator (S21 only)", _
            "Attenuator (S12 only)"}
        End Get
    End Property
    ''' <summary>
    ''' Returns a list of boolean values indicating if the defined length property is used in each standard type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property LengthNeeded() As Boolean()
        Get
            ' Has one entry per StandardTypes entry, in the same order. Every entry is False, so
            ' no standard type uses a defined length in this engine.
            Return {False, _
            False, _
            False, _
            False, _
            False, _
            False, _
            False}
        End Get
    End Property
    ''' <summary>
    ''' Returns a boolean value indicating if this algorithm requires a menu to be constructed
    ''' before running the calibration
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared ReadOnly Property MenuNeeded() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Returns a boolean value that indicates if the algorithm will overide 
    ''' the forced or assumed values associated with specific standards
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property WillForceValues() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Indicates if this algorithm is only for multiport calibrations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property AlgorithmIsMultiport() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Indicates if the algorithm requires wave parameter definitions
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property AlgorithIsWaveRepresentation() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Reports that the engine is not limited to one port. The solution below always fits error
    ''' terms on both ports.
    ''' </summary>
    Public Shared ReadOnly Property AlgorithmIsOneport() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Closes the calibration engine and clears up any memory associated with it
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CloseEngine()

    End Sub

    ''' <summary>
    ''' Runs the simulation performing specific algorithm
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList)
        ' The file name includes the simulation index, so each run writes its own solution file.
        ' The file is read back at the end of this method to refresh PreSolution.
        Dim solutionfilename_tag As String = myFinalResultsPath & "\Solution_" & (SimulationCount).ToString & ".txt"

        Dim StandCount As Integer = 0
        Dim ReciprocalStandCount As Integer = 0
        ' myData is reassigned for every standard processed below, so this initial matrix matters
        ' only if no standard is used.
        Dim myData As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        myData.Vector(1) = MechanismList1.FrequencyList
        myData.InitializeAsSParams()
        Dim mySolution As RealMatrix = New RealMatrix(MechanismList1.FrequencyList.NRows, 41, ".solution")
        Dim NumStandards As Integer = 0
        Dim NumReciprocalStandards As Integer = 0
        Dim HasReciprocalThru As Boolean = False

        Dim myStd As Integer
        'Determine the number of slighty shifted standards we have
        For myStd = 1 To myCalibrationModels.Count ' For a 4-receiver instrument

            ' The counting pass and the fill pass skip ignored standards by the same test, so the
            ' counts here equal the highest index the fill pass reaches.
            If myIgnoreCalibrationModels(myStd - 1) <> True Then
                ' Only terminations feed the one-port least-squares fit. Thru, reciprocal thru and
                ' both attenuator types share one counter and one set of array slots. Isolation
                ' standards and switch terms fall into Case Else and are not used.
                Select Case myCalibrationStdTypes(myStd - 1)
                    Case "Termination (S21=S12=0)" 'Determine the number of standards on port 1
                        NumStandards += 1
                    Case "Thru", "Attenuator (S21 only)", "Attenuator (S12 only)"
                        NumReciprocalStandards += 1
                    Case "Reciprocal thru"
                        NumReciprocalStandards += 1
                        HasReciprocalThru = True
                    Case Else
                        'Not used
                End Select
            End If
        Next
        'Populate the "Measured_S" matrix with the data from each standard
        Dim Numerical_thru As RealMatrix()
        ReDim Numerical_thru(NumReciprocalStandards) ' Make NumReciprocalStandards thru as during the solution for the termination tracking errors there would be a need to access Numerical_thru index starting from 0 itsgood that we keep 0 Thru
        Dim DefinedThru() As RealMatrix
        ReDim DefinedThru(NumReciprocalStandards) ' Same reasoning behind index 0 as above
        ' Rows are frequencies and columns are the terminations in list order. Because StandCount
        ' starts at 1, column k is the k-th non-ignored termination.
        Dim GammaLoad1 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, NumStandards)
        Dim GammaLoad2 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, NumStandards)
        Dim GammaMeasured1 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, NumStandards)
        Dim GammaMeasured2 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, NumStandards)
        Dim myMeasured_S_Corrected As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")
        mySolution.Vector(1) = MechanismList1.FrequencyList
        For myStd = 1 To myCalibrationModels.Count ' For a 4-receiver instrument

            If myIgnoreCalibrationModels(myStd - 1) <> True Then
                Select Case myCalibrationStdTypes(myStd - 1)
                    Case "Termination (S21=S12=0)"
                        StandCount += 1
                        ' The termination case reads columns 2-3 of the defined data as the port 1
                        ' reflection and columns 8-9 as the port 2 reflection, so each termination
                        ' entry supplies one load on each port.
                        myData = EquivalentDefinition(myCalibrationModels(myStd - 1), MechanismList1, -1, -1)
                        GammaLoad1.Vector(StandCount) = myData.Vector(2) + toComplex(0, 1) * myData.Vector(3)
                        GammaLoad2.Vector(StandCount) = myData.Vector(8) + toComplex(0, 1) * myData.Vector(9)
                        myData = myCalibrationMeasurements(myStd - 1).getSParams(MechanismList1)
                        ' Measured data are corrected for switch terms before use, so the fit
                        ' below works on corrected reflections.
                        myMeasured_S_Corrected = myData.SwitchTermCorrection(myData, MechanismList1)
                        GammaMeasured1.Vector(StandCount) = myMeasured_S_Corrected.Vector(2) + toComplex(0, 1) * myMeasured_S_Corrected.Vector(3)
                        GammaMeasured2.Vector(StandCount) = myMeasured_S_Corrected.Vector(8) + toComplex(0, 1) * myMeasured_S_Corrected.Vector(9)

                    Case "Thru", "Reciprocal thru", "Attenuator (S21 only)", "Attenuator (S12 only)"
                        ReciprocalStandCount += 1
                        ' Slots fill from 1 up to NumReciprocalStandards in list order. The
                        ' per-frequency loops below must visit the standards in the same order to
                        ' reach the same slot.
                        Numerical_thru(ReciprocalStandCount) = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")
                        DefinedThru(ReciprocalStandCount) = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")
                        Dim tempRM As RealMatrix
                        tempRM = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")
                        myData = myCalibrationMeasurements(myStd - 1).getSParams(MechanismList1)
                        tempRM = myData.SwitchTermCorrection(myData, MechanismList1)
                        Numerical_thru(ReciprocalStandCount).Fill(tempRM)
                        myData = EquivalentDefinition(myCalibrationModels(myStd - 1), MechanismList1, -1, -1)
                        tempRM = myData
                        DefinedThru(ReciprocalStandCount).Fill(tempRM)


                    Case Else
                        'Not used
                End Select
            End If
        Next

        'Make explict solution for the termination standards.

        Dim GammaLoad1T As New ComplexMatrix(NumStandards, MechanismList1.FrequencyList.NRows)
        Dim GammaLoad2T As New ComplexMatrix(NumStandards, MechanismList1.FrequencyList.NRows)
        Dim GammaMeasured1T As New ComplexMatrix(NumStandards, MechanismList1.FrequencyList.NRows)
        Dim GammaMeasured2T As New ComplexMatrix(NumStandards, MechanismList1.FrequencyList.NRows)
        ' The transpose gives one row per standard. Vector(freq) then returns, for one frequency,
        ' a column holding every standard, which is the one-row-per-equation layout Unterm
        ' expects.
        GammaLoad1T = Complex_Number_Class.modComplexFunctions.Transpose(GammaLoad1)
        GammaMeasured1T = Complex_Number_Class.modComplexFunctions.Transpose(GammaMeasured1)
        GammaLoad2T = Complex_Number_Class.modComplexFunctions.Transpose(GammaLoad2)
        GammaMeasured2T = Complex_Number_Class.modComplexFunctions.Transpose(GammaMeasured2)
        Dim mySolutionI_Complex As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 16)
        For myFreq = 1 To MechanismList1.FrequencyList.NRows
            For temp_n = 1 To 16
                ' PreSolution columns 2 to 33 are read as 16 real/imaginary pairs per frequency.
                ' For example, temp_n = 3 reads columns 6 and 7.
                mySolutionI_Complex.Element(myFreq, temp_n) = toComplex(MechanismList1.PreSolution.Element(myFreq, 2 + 2 * (temp_n - 1)), MechanismList1.PreSolution.Element(myFreq, 3 + 2 * (temp_n - 1)))
            Next
        Next

        Dim S11 As Complex
        Dim S22 As Complex
        Dim Ds As Complex
        Dim S11OnePort As Complex
        Dim DsOnePort As Complex
        Dim GammaIn1 As Complex
        Dim GammaIn2 As Complex
        Dim GammaOut1 As Complex
        For myFrequency = 1 To MechanismList1.FrequencyList.NRows
            Dim mySolutionT_C As New ComplexMatrix(4, 4)
            For temp_n = 1 To 4
                For temp_m = 1 To 4
                    ' Values are packed row-major into a 4x4 matrix: element (n, m) is value 1 +
                    ' 4(n-1) + (m-1). Element (1,3) is therefore value 3, which comes from
                    ' PreSolution columns 6-7.
                    mySolutionT_C.Element(temp_n, temp_m) = mySolutionI_Complex.Element(myFrequency, 1 + 4 * (temp_n - 1) + (temp_m - 1))
                Next
            Next
            Dim sourcePortMatch_Complex As Complex = mySolutionT_C.Element(1, 3)
            S11 = New Complex(0, 0)
            S22 = New Complex(0, 0)
            Ds = New Complex(0, 0)

            GammaOut1 = New Complex(0, 0)
            ' Unterm fits Gin = S11 + S22·Gin·GL - Ds·GL, which is the bilinear model when Ds =
            ' S11·S22 - S12·S21. S11·S22 - Ds is then the product of the two port 1 transmission
            ' terms, and GammaOut1 is its square root.
            Call Unterm(S11, S22, Ds, GammaMeasured1T.Vector(myFrequency), GammaLoad1T.Vector(myFrequency)) ' We always use port 1 to define 1 part of the isolation and the other port for the reminder
            GammaOut1 = Sqrt(S11 * S22 - Ds)
            ' The square root has two signs. The code keeps the one within 90 degrees of the
            ' previous solution's value. For example, if that value is 0.9 and the root is -0.9,
            ' the ratio is -1, its real part is negative, and the root is negated to 0.9.
            If (GammaOut1 / sourcePortMatch_Complex).Re < 0 Then
                GammaOut1 = -GammaOut1
            End If
            GammaIn1 = New Complex(0, 0)
            GammaIn2 = New Complex(0, 0)
            S11OnePort = New Complex(0, 0)
            DsOnePort = New Complex(0, 0)
            ' The arguments are in a different order here. Port 2's first unknown goes into
            ' S11OnePort, its second into GammaIn1, and its third into DsOnePort. GammaIn2 is the
            ' square root of port 2's transmission product, and no sign is chosen for it here.
            Call Unterm(S11OnePort, GammaIn1, DsOnePort, GammaMeasured2T.Vector(myFrequency), GammaLoad2T.Vector(myFrequency))
            GammaIn2 = Sqrt(GammaIn1 * S11OnePort - DsOnePort)
            Dim normalization_Complex As New Complex(1, 0)
            Dim Shared_Thru_GammaOUT_Loadside_Numerical() As Complex
            Dim Shared_Thru_Gamma2_Loadside_Numerical() As Complex
            ' Both arrays are sized like the thru arrays, with slot 0 unused. Each slot holds one
            ' standard's candidate, to be averaged after the loop.
            ReDim Shared_Thru_GammaOUT_Loadside_Numerical(NumReciprocalStandards)
            ReDim Shared_Thru_Gamma2_Loadside_Numerical(NumReciprocalStandards)
            ReciprocalStandCount = 0
            ' With a reciprocal thru present, each candidate comes from the measured thru alone.
            ' Otherwise each candidate is rebuilt from the defined thru together with the port 1
            ' and port 2 terms.
            If HasReciprocalThru = True Then
                For myStd = 1 To myCalibrationModels.Count ' For a 4-receiver instrument
                    ' Attenuators advance the counter too, as in the fill loop, so each thru reads its own
                    ' stored data; only Thru and Reciprocal thru are used in this branch.
                    If myIgnoreCalibrationModels(myStd - 1) = False And (myCalibrationStdTypes(myStd - 1) = "Attenuator (S21 only)" Or myCalibrationStdTypes(myStd - 1) = "Attenuator (S12 only)") Then ReciprocalStandCount += 1
                    If myIgnoreCalibrationModels(myStd - 1) = False And ((myCalibrationStdTypes(myStd - 1) = "Thru") Or myCalibrationStdTypes(myStd - 1) = "Reciprocal thru") Then
                        ReciprocalStandCount += 1
                        Dim Shared_Thru_S11_Num As New Complex(Numerical_thru(ReciprocalStandCount).Element(myFrequency, 4), Numerical_thru(ReciprocalStandCount).Element(myFrequency, 5))
                        Dim Shared_Thru_S21_Num As New Complex(Numerical_thru(ReciprocalStandCount).Element(myFrequency, 6), Numerical_thru(ReciprocalStandCount).Element(myFrequency, 7))
                        ' The candidate is the square root of measured columns 4-5 divided by
                        ' measured columns 6-7.
                        Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount) = Sqrt(Shared_Thru_S11_Num / Shared_Thru_S21_Num) ' we use the matched thru to trace the 1 port cal. All errors(mismatch,drift...) are compansated in the ABCD and symmetry of thru path will be introduced through normalize(CalcFactor) !!!
                        Dim Defined_Thru_S11_Num As New Complex(DefinedThru(ReciprocalStandCount).Element(myFrequency, 4), DefinedThru(ReciprocalStandCount).Element(myFrequency, 5)) ' The defined reciprocal thu is going to only account for the symmetry (presence and/or absence!!-due drift, uncompensated) in the system in an average sense
                        Dim Defined_Thru_S21_Num As New Complex(DefinedThru(ReciprocalStandCount).Element(myFrequency, 6), DefinedThru(ReciprocalStandCount).Element(myFrequency, 7))
                        Dim Defined_Thru_S12_Num As New Complex(DefinedThru(ReciprocalStandCount).Element(myFrequency, 2), DefinedThru(ReciprocalStandCount).Element(myFrequency, 3))
                        Dim Defined_Thru_S22_Num As New Complex(DefinedThru(ReciprocalStandCount).Element(myFrequency, 8), DefinedThru(ReciprocalStandCount).Element(myFrequency, 9))
                        Dim CalcFactor As New Complex()
                        ' CalcFactor combines port 1's S22 and port 2's GammaIn1 with the defined
                        ' thru entries. In this branch it is used only to test the sign of the
                        ' candidate.
                        CalcFactor = (1 - S22 * Defined_Thru_S12_Num - GammaIn1 * Defined_Thru_S22_Num - S22 * GammaIn1 * (Defined_Thru_S21_Num * Defined_Thru_S11_Num - Defined_Thru_S12_Num * Defined_Thru_S22_Num))
                        Dim Shared_Thru_GammaOUT_Loadside_Numerical_Normalized As Complex = GammaOut1 * Defined_Thru_S11_Num * (GammaIn2 * Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount)) / CalcFactor
                        ' Only the stored candidate's sign can change here; the normalized value
                        ' exists just for this test. The test keeps the candidate on the side
                        ' whose normalized form lies within 90 degrees of measured columns 4-5.
                        If (Shared_Thru_GammaOUT_Loadside_Numerical_Normalized / Shared_Thru_S11_Num).Re < 0 Then ' In case we are wrong with what we 1) condisder as gamma_out and what is gamma_in
                            Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount) = -Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount)
                        End If

                    End If
                Next
                normalization_Complex = toComplex(0, 0)
                For myStd = 1 To NumReciprocalStandards
                    normalization_Complex += Shared_Thru_GammaOUT_Loadside_Numerical(myStd)
                Next
                ' The arithmetic mean of the slots. For example, candidates of 0.4 and 0.6 give a
                ' normalization of 0.5.
                normalization_Complex = 1 / (NumReciprocalStandards) * normalization_Complex
            Else
                For myStd = 1 To myCalibrationModels.Count ' For a 4-receiver instrument
                    If myIgnoreCalibrationModels(myStd - 1) = False And ((myCalibrationStdTypes(myStd - 1) = "Thru") Or myCalibrationStdTypes(myStd - 1) = "Reciprocal thru" Or _
                                                                         myCalibrationStdTypes(myStd - 1) = "Attenuator (S21 only)" Or myCalibrationStdTypes(myStd - 1) = "Attenuator (S12 only)") Then
                        ReciprocalStandCount += 1
                        Dim Shared_Thru_S11_Num As New Complex(Numerical_thru(ReciprocalStandCount).Element(myFrequency, 4), Numerical_thru(ReciprocalStandCount).Element(myFrequency, 5))
                        Dim Shared_Thru_S21_Num As New Complex(Numerical_thru(ReciprocalStandCount).Element(myFrequency, 6), Numerical_thru(ReciprocalStandCount).Element(myFrequency, 7))
                        Dim Defined_Thru_S21_Num As New Complex(0, 0)
                        Dim Defined_Thru_S12_Num As New Complex(0, 0)
                        Dim Defined_Thru_S11_Num1 As New Complex(DefinedThru(ReciprocalStandCount).Element(myFrequency, 4), DefinedThru(ReciprocalStandCount).Element(myFrequency, 5))
                        Dim Defined_Thru_S21_Num1 As New Complex(DefinedThru(ReciprocalStandCount).Element(myFrequency, 6), DefinedThru(ReciprocalStandCount).Element(myFrequency, 7))
                        Dim Defined_Thru_S12_Num1 As New Complex(DefinedThru(ReciprocalStandCount).Element(myFrequency, 2), DefinedThru(ReciprocalStandCount).Element(myFrequency, 3))
                        Dim Defined_Thru_S22_Num1 As New Complex(DefinedThru(ReciprocalStandCount).Element(myFrequency, 8), DefinedThru(ReciprocalStandCount).Element(myFrequency, 9))
                        Dim CalcFactor As New Complex
                        ' the flexibility is the code is added here to allow reciprocal thru and/or attenuators standards or certain numerical solution similar to the prelim_sol attenuator calibration to only provide the reciprocal part of the numerical solution
                        CalcFactor = (1 - S22 * Defined_Thru_S12_Num1 - GammaIn1 * Defined_Thru_S22_Num1 - S22 * GammaIn1 * (Defined_Thru_S21_Num1 * Defined_Thru_S11_Num1 - Defined_Thru_S12_Num1 * Defined_Thru_S22_Num1))
                        ' Each direction is recovered by dividing one measured column pair by
                        ' GammaOut1 times the matching defined entry over CalcFactor. Measured
                        ' columns 4-5 give Defined_Thru_S21_Num, and columns 6-7 give
                        ' Defined_Thru_S12_Num.
                        Defined_Thru_S21_Num = Shared_Thru_S11_Num / (GammaOut1 * Defined_Thru_S11_Num1 / CalcFactor)
                        Defined_Thru_S12_Num = Shared_Thru_S21_Num / (GammaOut1 * Defined_Thru_S21_Num1 / CalcFactor)
                        Select Case myCalibrationStdTypes(myStd - 1)
                            Case "Thru", "Reciprocal thru"
                            Case "Attenuator (S21 only)"
                                ' For an attenuator, only the measured direction is kept. The
                                ' other direction is rebuilt so that the product of the two equals
                                ' GammaIn2 squared. For example, with GammaIn2 = 1 and S21 = 0.5,
                                ' S12 becomes 2.
                                Defined_Thru_S12_Num = GammaIn2 ^ 2 / Defined_Thru_S21_Num
                            Case "Attenuator (S12 only)"
                                Defined_Thru_S21_Num = GammaIn2 ^ 2 / Defined_Thru_S12_Num
                            Case Else
                        End Select

                        ' The square root of the ratio gives this standard's normalization
                        ' candidate, and the square root of the product gives its GammaIn2
                        ' candidate. With S21 = 0.5 and S12 = 2, these are 0.5 and 1.
                        Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount) = Sqrt(Defined_Thru_S21_Num / Defined_Thru_S12_Num)
                        Shared_Thru_Gamma2_Loadside_Numerical(ReciprocalStandCount) = Sqrt(Defined_Thru_S21_Num * Defined_Thru_S12_Num)
                        ' The first standard fixes the sign, by keeping S21 within 90 degrees of
                        ' the product of its two roots. Every later standard's roots are then
                        ' aligned to within 90 degrees of the first standard's, so the averages
                        ' below do not cancel.
                        If ReciprocalStandCount = 1 Then ' A21
                            If (Defined_Thru_S21_Num / (Shared_Thru_Gamma2_Loadside_Numerical(ReciprocalStandCount) * Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount))).Re < 0 Then
                                Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount) = -Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount) ' only makes sense to pick 1 sign so I used A21
                            End If
                        Else
                            If (Shared_Thru_Gamma2_Loadside_Numerical(ReciprocalStandCount) / Shared_Thru_Gamma2_Loadside_Numerical(1)).Re < 0 Then
                                Shared_Thru_Gamma2_Loadside_Numerical(ReciprocalStandCount) = -Shared_Thru_Gamma2_Loadside_Numerical(ReciprocalStandCount)
                            End If
                            If (Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount) / Shared_Thru_GammaOUT_Loadside_Numerical(1)).Re < 0 Then
                                Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount) = -Shared_Thru_GammaOUT_Loadside_Numerical(ReciprocalStandCount)
                            End If
                        End If

                    End If
                Next
                normalization_Complex = toComplex(0, 0)
                ' The Unterm value of GammaIn2 is replaced by the mean of the per-standard product
                ' roots. The attenuator substitutions above still used the Unterm value, because
                ' this overwrite happens only after that loop.
                GammaIn2 = toComplex(0, 0)
                For myStd = 1 To NumReciprocalStandards
                    normalization_Complex += Shared_Thru_GammaOUT_Loadside_Numerical(myStd)
                    GammaIn2 += Shared_Thru_Gamma2_Loadside_Numerical(myStd)
                Next
                normalization_Complex = 1 / (NumReciprocalStandards) * normalization_Complex
                GammaIn2 = 1 / (NumReciprocalStandards) * GammaIn2
            End If
            ' Solution layout: column 1 holds the frequency, set before the loop, and each pair
            ' holds real then imaginary parts. Columns 2-3 hold S11, 4-5 S22, 6-7 GammaOut1, 8-9
            ' GammaIn1, 10-11 S11OnePort, 12-13 GammaIn2 and 14-15 the normalization. Column 16 is
            ' set to 1.
            mySolution.Element(myFrequency, 2) = S11.Re
            mySolution.Element(myFrequency, 3) = S11.Im
            mySolution.Element(myFrequency, 4) = S22.Re
            mySolution.Element(myFrequency, 5) = S22.Im
            mySolution.Element(myFrequency, 6) = GammaOut1.Re
            mySolution.Element(myFrequency, 7) = GammaOut1.Im
            mySolution.Element(myFrequency, 8) = GammaIn1.Re
            mySolution.Element(myFrequency, 9) = GammaIn1.Im
            mySolution.Element(myFrequency, 10) = S11OnePort.Re
            mySolution.Element(myFrequency, 11) = S11OnePort.Im
            mySolution.Element(myFrequency, 12) = GammaIn2.Re
            mySolution.Element(myFrequency, 13) = GammaIn2.Im
            mySolution.Element(myFrequency, 14) = normalization_Complex.Re
            mySolution.Element(myFrequency, 15) = normalization_Complex.Im
            mySolution.Element(myFrequency, 16) = 1

            ' PreSolutionFlag is compared with the string "True", not with a Boolean.
            If MechanismList1.PreSolutionFlag = "True" Then
                If MechanismList1.SecondtierCalibration = True Then
                    Dim myTrcData As New RealMatrix(2, 1, "")
                    myTrcData.Element(1, 1) = MechanismList1.FixtureLength1
                    myTrcData.Element(2, 1) = MechanismList1.FixtureLength2

                    Dim ActualArg As Double
                    Dim ArgumentDifference As Double

                    ActualArg = Arg(GammaOut1)
                    ' This is the phase of a line of length FixtureLength1: -2π·f·L/c. Frequency
                    ' is scaled from GHz by 1e9 and length by 0.01. For example, 1 GHz and 3 gives
                    ' about -0.629 rad.
                    ArgumentDifference = (-2 * pi * MechanismList1.FrequencyList.Element(myFrequency, 1) * 1000000000.0 * myTrcData.Element(1, 1) * 0.01) / (2.99792458 * (10 ^ 8))

                    ' CLng rounds the phase gap, in units of π, to the nearest whole number. For
                    ' example, ActualArg = 2.5 with -0.629 gives 3.129/π ≈ 0.996, which rounds to
                    ' 1. An odd result negates the stored GammaOut1 and normalization columns; the
                    ' GammaOut1 variable itself is left unchanged.
                    If Math.Abs(CLng((ActualArg - ArgumentDifference) / (pi))) Mod 2 = 1 Then ' we substract the effect if the length of a side from the phase of GammaOut from numerical solution and we should make it equal to a multiple of pi!!
                        mySolution.Element(myFrequency, 6) = -mySolution.Element(myFrequency, 6)
                        mySolution.Element(myFrequency, 7) = -mySolution.Element(myFrequency, 7)
                        mySolution.Element(myFrequency, 14) = -mySolution.Element(myFrequency, 14)
                        mySolution.Element(myFrequency, 15) = -mySolution.Element(myFrequency, 15)
                    End If
                    ' The normalization is re-read from the stored columns, so the checks below
                    ' see any sign flip made just above.
                    normalization_Complex = toComplex(mySolution.Element(myFrequency, 14), mySolution.Element(myFrequency, 15))

                    ArgumentDifference = (-2 * pi * MechanismList1.FrequencyList.Element(myFrequency, 1) * 1000000000.0 * myTrcData.Element(2, 1) * 0.01) / (2.99792458 * (10 ^ 8))
                    ' GammaIn2 divided by and multiplied by the normalization is compared against
                    ' FixtureLength2's line phase. A mismatch only sets ErrorReport, and each new
                    ' mismatch overwrites the message, so the last flagged frequency is the one
                    ' reported.
                    If (GammaIn2 / normalization_Complex / Exp(toComplex(0, ArgumentDifference))).Re < 0 Then
                        MechanismList1.ErrorReport = "Sign discrepancy in nominal S2(1,2) at " & MechanismList1.FrequencyList.Element(myFrequency, 1).ToString & " GHz!"
                    End If
                    If (GammaIn2 * normalization_Complex / Exp(toComplex(0, ArgumentDifference))).Re < 0 Then
                        MechanismList1.ErrorReport = "Sign discrepancy in nominal S2(2,1) at " & MechanismList1.FrequencyList.Element(myFrequency, 1).ToString & " GHz!"
                    End If
                End If
            End If

        Next myFrequency

        ' The solution is written to file and read back as a 33-column four-port layout, which
        ' becomes PreSolution. The next call's sign choices are then based on this run's results.
        Call Write(mySolution, solutionfilename_tag, Nothing)
        Dim myPreSolutionData As New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")

        myPreSolutionData.Read4x4SEfromSolutionVector(solutionfilename_tag)
        MechanismList1.PreSolution = myPreSolutionData

    End Sub
    ''' <summary>
    ''' Solves for the three terms of one port by least squares. G_in holds measured reflections and
    ''' G_L defined loads, one row per standard in the same order. Each row i gives the equation Gin
    ''' = S11 + S22·Gin·GL - Ds·GL.
    ''' </summary>
    Private Sub Unterm(ByRef S11 As Complex, ByRef S22 As Complex, ByRef Ds As Complex, ByVal G_in As ComplexMatrix, ByVal G_L As ComplexMatrix)
        ' Three complex unknowns need at least three equations, so fewer standards cannot be
        ' solved.
        If G_in.NRows < 3 Then
            Throw New ArgumentException("CalEng_SOLT:Unterm Fewer than three standards used in an SOLT calibration on one of the ports!")
        End If
        Dim M As New ComplexMatrix(G_in.NRows, 3)
        Dim X As New ComplexMatrix(G_in.NRows, 1)
        Dim i As Integer
        For i = 1 To G_in.NRows
            X.Element(i, 1) = -G_in.Element(i, 1)
            M.Element(i, 1) = toComplex(-1, 0)
            M.Element(i, 2) = -G_in.Element(i, 1) * G_L.Element(i, 1)
            M.Element(i, 3) = G_L.Element(i, 1)
        Next i
        Dim Solution As New ComplexMatrix(3, 1)
        Dim M_Temp As New ComplexMatrix(3, G_in.NRows)
        M_Temp = ConjTranspose(M)
        ' Solves the normal equations (Mᴴ·M)⁻¹·Mᴴ·X using the conjugate transpose, which is the
        ' complex least-squares fit. With exactly three standards this is a direct solve of the
        ' three equations.
        Solution = (M_Temp * M) ^ -1 * (M_Temp * X)
        S11 = Solution.Element(1, 1)
        S22 = Solution.Element(2, 1)
        Ds = Solution.Element(3, 1)
    End Sub
    ''' <summary>
    ''' Has an empty body. MenuNeeded returns False for this engine.
    ''' </summary>
    Public Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As MechanismList)

    End Sub

End Class
