Imports Complex_Number_Class

Partial Public Class UserDLL_CalEng1
    Implements CalibrationEngine1
    'This calibration algorithm uses the SOLT method to obtain a two port calibration
    '3 OPEN/SHORT/LOAD standards are required for each port
    'One or more reciprocal THRUs are used to establish the relative transmission tracking of the
    'forward and reverse measurements

    Shared ReadOnly Property Description() As String()
        Get
            Description = New String() {"The SOLT calibration algorithm is very simple and extremely robust. " & _
                                            "You need at least three one-port standards on each port, and a thru connection. " & _
                                            "The three one-port standards must be well separated on the Smith Chart at all frequencies, or you must " & _
                                            "add additional one-port standards until at least three of the one-port standards are well separated at every frequency. " & _
                                            "This algorithm uses a least-squares fit on each port using the one-port standards, " & _
                                            "followed by a determination of the thru parameters based on the thru connection. " & _
                                            " The one-port standards must come in pairs, with one one-port standard on each port.", "", _
                                            "If you use only thru standards, the thru will be used to set the transmission tracking, and must be fully defined. " & _
                                            "If you use a reciprocal thru, or a combination of reciprocal thrus and regular thrus, " & _
                                            "the transmission tracking terms will be determined from the termination standards. " & _
                                            "The thrus and reciprocal thrus will only be used to adjust the ratio of the forward and reverse transmission tracking terms.", "", "Written by Jordan Ellis"}
        End Get
    End Property

    Shared ReadOnly Property StandardTypes() As String()
        Get
            ' These strings must match the Select Case labels in RunCalibration exactly, or a
            ' standard is silently skipped.
            Return New String() {"Thru", "Termination (S21=S12=0)", "Isolation standard", "Switch terms", "Reciprocal thru"}
        End Get
    End Property
    Shared ReadOnly Property LengthNeeded() As Boolean()
        Get
            ' Has one entry for each of the five StandardTypes.
            Return New Boolean() {False, False, False, False, False}
        End Get
    End Property
    Shared ReadOnly Property MenuNeeded() As Boolean
        Get
            Return False
        End Get
    End Property
    Shared ReadOnly Property WillForceValues() As Boolean
        Get
            Return False
        End Get
    End Property
    Shared ReadOnly Property AlgorithmIsMultiport() As Boolean
        Get
            Return False
        End Get
    End Property
    Shared ReadOnly Property AlgorithIsWaveRepresentation() As Boolean
        Get
            Return False
        End Get
    End Property

    Shared ReadOnly Property AlgorithmIsOneport() As Boolean
        Get
            Return False
        End Get
    End Property

    Sub CloseEngine() Implements CalibrationEngine1.CloseEngine
        'This is called to cleanup after the algorithm is finished being used.

    End Sub

    Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList) Implements CalibrationEngine1.RunCalibration
        'myInitializeMenuFile is the root path + the initialization menu file
        'myRootPath is essentially the directory the user can store non-results files
        'myFinalResultsPath is the directory where the solution is stored
        'MechanismList1 has all of the information about the calibration and the measurements

        Dim SolutionFile As String = myFinalResultsPath & "\Solution_" & SimulationCount.ToString & ".txt"
        ' irefl runs from 1 to ntherm in the second pass, giving one column per termination.
        Dim irefl As Integer = 0  'Initialize the counter for reflective standards
        Dim ithru As Integer = 0
        Dim i As Integer

        Dim SZ11term As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
        SZ11term.Vector(1) = MechanismList1.FrequencyList
        SZ11term.InitializeAsSParams()

        Dim SZSwitch As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".switch")
        Dim SZiso As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".iso")

        'This is what the solution will be stored in
        Dim Solution As New RealMatrix(MechanismList1.FrequencyList.NRows, 41, ".solution")

        Dim ntherm As Integer = 0
        Dim thrucount As Integer = 0
        Dim hasReciprocalThru As Boolean = False

        'The first step is to count how many termination standards we have and how many thrus
        For i = 1 To myCalibrationModels.Count
            ' The standard lists are zero-based while i runs from 1, hence i - 1.
            If myIgnoreCalibrationModels(i - 1) = False Then
                Select Case myCalibrationStdTypes(i - 1)
                    Case "Termination (S21=S12=0)"
                        'This is a termination standard, so we will increment ntherm
                        ntherm = (ntherm + 1)
                    Case "Isolation standard"
                        ' Loading these during the counting pass means they are already set on
                        ' MechanismList1 before any measurement is corrected in the second pass,
                        ' whatever their order in the list.
                        SZiso = myCalibrationMeasurements(i - 1).getSParams(MechanismList1)
                        MechanismList1.IsolationTerms = SZiso
                    Case "Switch terms"
                        SZSwitch = myCalibrationMeasurements(i - 1).getSParams(MechanismList1)
                        MechanismList1.SwitchTerms = SZSwitch
                    Case "Thru"
                        'This is a thru, so increment the thru counter
                        thrucount = thrucount + 1
                    Case "Reciprocal thru"
                        thrucount = thrucount + 1
                        hasReciprocalThru = True
                End Select
            End If
        Next

        'Now that we know the number of thrus and reciprocal thrus, we can size the thru arrays in order to keep track of them all
        Dim SThru(thrucount) As RealMatrix
        Dim SZThru(thrucount) As RealMatrix

        ' Rows are frequencies and there is one column per termination. Port 1 uses the
        ' definition's S11 (columns 2-3), and port 2 uses its S22 (columns 8-9) from the same
        ' standard.
        Dim SZinputOpen As New ComplexMatrix(MechanismList1.FrequencyList.NRows, ntherm)
        Dim SZinputThrough As New ComplexMatrix(MechanismList1.FrequencyList.NRows, ntherm)
        Dim SZoutputOpen As New ComplexMatrix(MechanismList1.FrequencyList.NRows, ntherm)
        Dim SZoutputThrough As New ComplexMatrix(MechanismList1.FrequencyList.NRows, ntherm)
        Dim SZ11termCorrected As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")

        'Now, let's build up the equations we need to solve
        Solution.Vector(1) = MechanismList1.FrequencyList 'Easy, copy the first vector
        For i = 1 To myCalibrationModels.Count
            If myIgnoreCalibrationModels(i - 1) = False Then
                Select Case myCalibrationStdTypes(i - 1)
                    Case "Termination (S21=S12=0)"
                        irefl = irefl + 1 'Increment the reflection standard index counter
                        SZ11term = EquivalentDefinition(myCalibrationModels(i - 1), MechanismList1)
                        SZinputOpen.Vector(irefl) = SZ11term.Vector(2) + toComplex(0, 1) * SZ11term.Vector(3)
                        SZoutputOpen.Vector(irefl) = SZ11term.Vector(8) + toComplex(0, 1) * SZ11term.Vector(9)

                        ' Only the measurement is switch-term corrected, never the definition. S21
                        ' and S12 of a termination are ignored.
                        SZ11term = myCalibrationMeasurements(i - 1).getSParams(MechanismList1)
                        'Correct for the switch terms
                        SZ11termCorrected = SZ11term.SwitchTermCorrection(SZ11term, MechanismList1)

                        'Now, place the corrected measurements in the measurement vectors
                        SZinputThrough.Vector(irefl) = SZ11termCorrected.Vector(2) + toComplex(0, 1) * SZ11termCorrected.Vector(3)
                        SZoutputThrough.Vector(irefl) = SZ11termCorrected.Vector(8) + toComplex(0, 1) * SZ11termCorrected.Vector(9)

                    Case "Thru", "Reciprocal thru"  'This is a thru, so record it in the thru matrices and increment the thru counter
                        ithru = ithru + 1 'Increment the thru counter

                        'First, we must initialize the thru
                        SThru(ithru) = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")
                        SZThru(ithru) = New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")

                        Dim SthruPrime As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, "")

                        SZ11term = myCalibrationMeasurements(i - 1).getSParams(MechanismList1) 'Load the measured parameters for the thru
                        SthruPrime = SZ11term.SwitchTermCorrection(SZ11term, MechanismList1)  'Correct for the switch terms now.
                        SThru(ithru).Fill(SthruPrime)
                        ' The definition of the thru is stored as-is, without switch-term
                        ' correction.
                        SZ11term = EquivalentDefinition(myCalibrationModels(i - 1), MechanismList1)
                        SthruPrime = SZ11term
                        SZThru(ithru).Fill(SthruPrime)
                        'Done

                End Select
            End If
        Next

        Dim SZinputOpen_Transpose, SZinputThrough_Transpose, SZoutputOpen_Transpose, SZoutputThrough_Transpose As New ComplexMatrix(ntherm, MechanismList1.FrequencyList.NRows)

        'Make the various data classes, transposing them along the way, of course.
        SZinputOpen_Transpose = Transpose(SZinputOpen)
        SZinputThrough_Transpose = Transpose(SZinputThrough)
        SZoutputOpen_Transpose = Transpose(SZoutputOpen)
        SZoutputThrough_Transpose = Transpose(SZoutputThrough)

        Dim SolutionVector As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 16)

        'Load the previous solution into the solution vector
        For i = 1 To MechanismList1.FrequencyList.NRows   'Each frequency is done separately
            Dim counter As Integer               'At each frequency, there are 16 complex terms
            For counter = 1 To 16
                ' Complex term c sits in columns 2+2(c-1) and 3+2(c-1). Term 16 uses columns 32
                ' and 33.
                SolutionVector.Element(i, counter) = toComplex(MechanismList1.PreSolution.Element(i, (2 + (2 * (counter - 1)))), MechanismList1.PreSolution.Element(i, (3 + (2 * (counter - 1)))))
            Next
        Next

        Dim TmatrixS_11solution, TmatrixS_12solution, TmatrixS_21solution, TmatrixS_22solution As Complex
        Dim TmatrixS_11solutionPrime As Complex
        For i = 1 To MechanismList1.FrequencyList.NRows    'Now, we progress through each frequency and use our solution vector
            Dim myTmatrix As New ComplexMatrix(4, 4)
            Dim i1, i2 As Integer
            For i1 = 1 To 4
                For i2 = 1 To 4
                    ' Terms fill the 4x4 matrix row by row. Element (i1,i2) is term
                    ' 1+4(i1-1)+(i2-1), so (2,1) is term 5.
                    myTmatrix.Element(i1, i2) = SolutionVector.Element(i, 1 + (4 * (i1 - 1)) + (i2 - 1))   'Finally, we can fill the matrix
                Next
            Next

            Dim S_11solution As New Complex
            ' Element (1,3) is term 3, which comes from columns 6 and 7 of PreSolution. It serves
            ' only as a phase reference for the new root.
            S_11solution = myTmatrix.Element(1, 3)

            Dim TmatrixS_11Solution1, TmatrixS_12Solution1, TmatrixS_21Solution1, TmatrixS_22Solution1 As New Complex(0, 0)

            Unterm(TmatrixS_11Solution1, TmatrixS_12Solution1, TmatrixS_22Solution1, SZinputThrough_Transpose.Vector(i), SZinputOpen_Transpose.Vector(i))

            ' x1*x2 - x3 leaves only the reflection tracking product, so this is its square root.
            ' For the ideal port, Sqrt(0*0 - (-1)) = 1, but the root's sign is still open.
            TmatrixS_21Solution1 = Sqrt((TmatrixS_11Solution1 * TmatrixS_12Solution1) - TmatrixS_22Solution1)

            'Solve the phase ambiguity
            If ((TmatrixS_21Solution1 / S_11solution).Re < 0) Then
                TmatrixS_21Solution1 = -TmatrixS_21Solution1
            End If

            TmatrixS_11solution = New Complex(0, 0)
            TmatrixS_12solution = New Complex(0, 0)
            TmatrixS_21solution = New Complex(0, 0)
            TmatrixS_22solution = New Complex(0, 0)

            ' The first two arguments are swapped compared with port 1. Here TmatrixS_12solution
            ' gets the directivity-like term x1 and TmatrixS_11solution gets the match-like term
            ' x2.
            Unterm(TmatrixS_12solution, TmatrixS_11solution, TmatrixS_22solution, SZoutputThrough_Transpose.Vector(i), SZoutputOpen_Transpose.Vector(i))

            TmatrixS_21solution = Sqrt((TmatrixS_11solution * TmatrixS_12solution) - TmatrixS_22solution)

            TmatrixS_11solutionPrime = New Complex(1, 0)

            ' These are rebuilt for every frequency and indexed 1 to thrucount, like SThru.
            Dim TmatrixS_11solutionArray(thrucount) As Complex
            Dim TmatrixS_21solutionArray(thrucount) As Complex

            ' ithru must count the thrus in the same order and with the same skips as the second
            ' pass, so that it points at the matching SThru and SZThru entries.
            ithru = 0  'By zeroing ithru, we count up all of the thrus again
            If hasReciprocalThru Then    'Reciprocal thru case
                'The thrus are only used to find the ratio of the forward and reverse transmission tracking terms
                For i2 = 1 To myCalibrationModels.Count

                    If (myIgnoreCalibrationModels(i2 - 1) = False) And ((myCalibrationStdTypes(i2 - 1) = "Thru") Or (myCalibrationStdTypes(i2 - 1) = "Reciprocal thru")) Then
                        ithru = ithru + 1

                        Dim S21bar As New Complex(SThru(ithru).Element(i, 4), SThru(ithru).Element(i, 5))
                        Dim S12bar As New Complex(SThru(ithru).Element(i, 6), SThru(ithru).Element(i, 7))

                        ' This is the measured forward/reverse ratio. Its square root still has
                        ' two possible signs.
                        TmatrixS_11solutionArray(ithru) = Sqrt(S21bar / S12bar)

                        Dim S21def As New Complex(SZThru(ithru).Element(i, 4), SZThru(ithru).Element(i, 5))
                        Dim S12def As New Complex(SZThru(ithru).Element(i, 6), SZThru(ithru).Element(i, 7))
                        Dim S11def As New Complex(SZThru(ithru).Element(i, 2), SZThru(ithru).Element(i, 3))
                        Dim S22def As New Complex(SZThru(ithru).Element(i, 8), SZThru(ithru).Element(i, 9))
                        Dim Denominator As New Complex
                        ' The defined thru, embedded between the port 1 match
                        ' (TmatrixS_12Solution1) and the port 2 match (TmatrixS_11solution).
                        ' S-parameter columns are 2-3 S11, 4-5 S21, 6-7 S12, 8-9 S22.
                        Denominator = 1 - (TmatrixS_12Solution1 * S11def) - (TmatrixS_11solution * S22def) - (TmatrixS_12Solution1 * TmatrixS_11solution * ((S12def * S21def) - (S11def * S22def)))
                        Dim S21barP As Complex = TmatrixS_21Solution1 * (TmatrixS_21solution * TmatrixS_11solutionArray(ithru)) * S21def / Denominator

                        'Choose the branch of the square root that reproduces the measured transmission
                        If (S21barP / S21bar).Re < 0 Then
                            TmatrixS_11solutionArray(ithru) = -TmatrixS_11solutionArray(ithru)
                        End If
                    End If
                Next

                'Find the average ratio over all of the thrus
                TmatrixS_11solutionPrime = toComplex(0, 0)

                For i2 = 1 To thrucount
                    TmatrixS_11solutionPrime = TmatrixS_11solutionPrime + TmatrixS_11solutionArray(i2)
                Next
                ' At least one thru is needed, or this divides by zero. Averaging is valid only
                ' because the signs were aligned in the loop above.
                TmatrixS_11solutionPrime = (1 / thrucount) * (TmatrixS_11solutionPrime)

            Else    'Thru case
                'The thrus set both the transmission tracking and the ratio of the forward and reverse transmission tracking terms
                For i2 = 1 To myCalibrationModels.Count

                    If (myIgnoreCalibrationModels(i2 - 1) = False) And ((myCalibrationStdTypes(i2 - 1) = "Thru") Or (myCalibrationStdTypes(i2 - 1) = "Reciprocal thru")) Then

                        ithru = ithru + 1

                        'Measured S-parameters of the thru after switch term correction
                        Dim S21bar As New Complex(SThru(ithru).Element(i, 4), SThru(ithru).Element(i, 5))
                        Dim S12bar As New Complex(SThru(ithru).Element(i, 6), SThru(ithru).Element(i, 7))
                        Dim Forward As New Complex(0, 0)
                        Dim Reverse As New Complex(0, 0)
                        'Defined S-parameters of the thru
                        Dim S21def As New Complex(SZThru(ithru).Element(i, 4), SZThru(ithru).Element(i, 5))
                        Dim S12def As New Complex(SZThru(ithru).Element(i, 6), SZThru(ithru).Element(i, 7))
                        Dim S11def As New Complex(SZThru(ithru).Element(i, 2), SZThru(ithru).Element(i, 3))
                        Dim S22def As New Complex(SZThru(ithru).Element(i, 8), SZThru(ithru).Element(i, 9))
                        Dim Denominator As New Complex
                        Denominator = 1 - (TmatrixS_12Solution1 * S11def) - (TmatrixS_11solution * S22def) - (TmatrixS_12Solution1 * TmatrixS_11solution * ((S12def * S21def) - (S11def * S22def)))
                        ' Dividing out port 1 tracking and the embedded thru leaves Forward = t*k
                        ' and Reverse = t/k. So k = Sqrt(F/R) and t = Sqrt(F*R). For F=4 and R=1,
                        ' k=2 and t=2.
                        Forward = S21bar / (TmatrixS_21Solution1 * S21def / Denominator)
                        Reverse = S12bar / (TmatrixS_21Solution1 * S12def / Denominator)

                        TmatrixS_11solutionArray(ithru) = Sqrt(Forward / Reverse)
                        TmatrixS_21solutionArray(ithru) = Sqrt(Forward * Reverse)

                        If ithru = 1 Then
                            Dim Reference As New Complex(1, 0)
                            ' Each root carries its own sign, so t*k can come out as -F. For
                            ' example, t=2 and k=-2 give -4 and a ratio of -1, and then k is
                            ' flipped.
                            If (Forward / (TmatrixS_21solutionArray(ithru) * TmatrixS_11solutionArray(ithru))).Re < 0 Then
                                TmatrixS_11solutionArray(ithru) = -TmatrixS_11solutionArray(ithru)
                            End If
                        Else
                            Dim Reference As New Complex(1, 0)
                            'Keep the same branch of the square roots as the first thru
                            If (TmatrixS_21solutionArray(ithru) / TmatrixS_21solutionArray(1)).Re < 0 Then
                                TmatrixS_21solutionArray(ithru) = -TmatrixS_21solutionArray(ithru)
                            End If
                            If (TmatrixS_11solutionArray(ithru) / TmatrixS_11solutionArray(1)).Re < 0 Then
                                TmatrixS_11solutionArray(ithru) = -TmatrixS_11solutionArray(ithru)
                            End If
                        End If
                    End If
                Next

                'Find the average values over all of the thrus
                TmatrixS_11solutionPrime = toComplex(0, 0)
                TmatrixS_21solution = toComplex(0, 0)

                For i2 = 1 To thrucount
                    TmatrixS_11solutionPrime = TmatrixS_11solutionPrime + TmatrixS_11solutionArray(i2)
                    TmatrixS_21solution = TmatrixS_21solution + TmatrixS_21solutionArray(i2)
                Next
                ' Same rule as the reciprocal case: thrucount must be at least 1.
                TmatrixS_11solutionPrime = (1 / thrucount) * (TmatrixS_11solutionPrime)
                TmatrixS_21solution = (1 / thrucount) * (TmatrixS_21solution)
            End If

            'Now, simply place the values in the output matrix as the solution
            Solution.Element(i, 2) = TmatrixS_11Solution1.Re
            Solution.Element(i, 3) = TmatrixS_11Solution1.Im
            Solution.Element(i, 4) = TmatrixS_12Solution1.Re
            Solution.Element(i, 5) = TmatrixS_12Solution1.Im
            Solution.Element(i, 6) = TmatrixS_21Solution1.Re
            Solution.Element(i, 7) = TmatrixS_21Solution1.Im
            Solution.Element(i, 8) = TmatrixS_11solution.Re
            Solution.Element(i, 9) = TmatrixS_11solution.Im
            Solution.Element(i, 10) = TmatrixS_12solution.Re
            Solution.Element(i, 11) = TmatrixS_12solution.Im
            Solution.Element(i, 12) = TmatrixS_21solution.Re
            Solution.Element(i, 13) = TmatrixS_21solution.Im
            Solution.Element(i, 14) = TmatrixS_11solutionPrime.Re
            Solution.Element(i, 15) = TmatrixS_11solutionPrime.Im
            Solution.Element(i, 16) = 1
        Next

        'Save the solution and load it back as the error model
        modComplexFunctions.Write(Solution, SolutionFile, Nothing)
        ' The error model handed back is parsed from the file just written, so the file's column
        ' layout is what connects these two steps.
        Dim FinalSolution As RealMatrix
        FinalSolution = New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
        FinalSolution.Read4x4SEfromSolutionVector(SolutionFile)
        MechanismList1.PreSolution = FinalSolution

    End Sub

    ''' <summary>
    ''' Solves the one-port error model by least squares from every termination at one frequency.
    ''' G_in is the measured and G_L the defined reflection, one row per standard. With Gm = (x1 -
    ''' x3*GL)/(1 - x2*GL), each row reads -x1 - Gm*GL*x2 + GL*x3 = -Gm. The ideal port x1=0, x2=0,
    ''' x3=-1 gives Gm = GL.
    ''' </summary>
    Private Sub Unterm(ByRef S11 As Complex, ByRef S22 As Complex, ByRef Ds As Complex, ByVal G_in As ComplexMatrix, ByVal G_L As ComplexMatrix)
        'Remember, this is ALWAYS the S-parameters for the pulled out standard. So, applying the unterm standard situation just means that
        '(S21=S12=0)

        Dim MyPhaseInfo As New ComplexMatrix(G_in.NRows, 3)
        Dim MyPhaseKnown As New ComplexMatrix(G_in.NRows, 1)
        Dim i As Integer

        For i = 1 To G_in.NRows
            MyPhaseKnown.Element(i, 1) = -G_in.Element(i, 1)
            MyPhaseInfo.Element(i, 1) = toComplex(-1, 0)
            MyPhaseInfo.Element(i, 2) = -G_in.Element(i, 1) * G_L.Element(i, 1)
            MyPhaseInfo.Element(i, 3) = G_L.Element(i, 1)
        Next
        'OK, so we need to find MyPhaseInfo * MyPhase = MyPhaseKnown

        Dim MyPhase As ComplexMatrix = New ComplexMatrix(3, 1)
        Dim MyPhaseInfoT As ComplexMatrix = New ComplexMatrix(3, G_in.NRows)

        MyPhaseInfoT = ConjTranspose(MyPhaseInfo)

        ' These are the normal equations (A^H A)^-1 A^H b. At least three standards with well
        ' separated G_L are needed, otherwise the 3x3 product cannot be inverted.
        MyPhase = (MyPhaseInfoT * MyPhaseInfo) ^ -1 * (MyPhaseInfoT * MyPhaseKnown)
        S11 = MyPhase.Element(1, 1)
        S22 = MyPhase.Element(2, 1)
        Ds = MyPhase.Element(3, 1)
    End Sub

    Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As MechanismList) Implements CalibrationEngine1.InitializeMenu

    End Sub
End Class
