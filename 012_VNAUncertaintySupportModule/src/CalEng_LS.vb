' Computes the two error boxes of a two-port VNA calibration by least squares, one frequency at a
' time, from thru, attenuator and termination standards, and writes them as a solution file.
' RunCalibration first counts the standards not flagged to be ignored. It then fills per-standard
' columns with model data and with switch-term-corrected measured data. At each frequency it
' averages the thrus, stacks four equations per attenuator and two per termination into M x = N,
' and solves for three unknowns; the result is scaled to unit determinant, converted to
' S-parameters, sign-aligned and stored. A run with InitializeFlag set must come before perturbed
' runs because it fills InitialModels, and each run's result becomes the PreSolution that a later
' run with PreSolutionFlag "False" aligns against.
Imports Complex_Number_Class

<Serializable()> _
Public Class CalEng_LS
    Inherits VNAUncertaintySupportModule.CalibrationEngine

    ''' <summary>
    ''' Text shown to the user; each entry is a paragraph, and the empty strings act as blank
    ''' separators.
    ''' </summary>
    Shared ReadOnly Property Description() As String()
        Get
            Return {"The least squares (LS) calibration algorithm is very simple and extremely robust. You need a thru connection and enough standards to fully define the error boxes. For example, one could use thru, short, and load standards, or just a thru and a series resistor. One-port standards must come in pairs, with one one-port standard on each port.", "", "The algorithm is based on the following paper. Harrow, Neil P., and Owen T. Brisk. ""Series-resistor calibration."" 50th ARFTG Conference Digest. 1997.", "", "Written by Mara E. Quill and Neil Harrow"}
        End Get
    End Property
    ''' <summary>
    ''' RunCalibration compares these names by exact string and acts only on the first three;
    ''' standards tagged with the last two fall through its Select Case and add no equations.
    ''' </summary>
    Shared ReadOnly Property StandardTypes() As String()
        Get
            Return {"Thru", "Termination (S21=S12=0)", "Attenuator", "Isolation standard", "Switch terms"}
        End Get
    End Property
    ''' <summary>
    ''' One flag per entry of StandardTypes, in the same order, so the two arrays must keep the same
    ''' five elements together.
    ''' </summary>
    Shared ReadOnly Property LengthNeeded() As Boolean()
        Get
            Return {False, False, False, False, False}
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
    ''' <summary>
    ''' The engine works only on a two-port S-parameter representation, so these capability flags
    ''' all return False.
    ''' </summary>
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


    ''' <summary>
    ''' The engine holds no resources, so there is nothing to release here.
    ''' </summary>
    Public Sub CloseEngine()

    End Sub

    ''' <summary>
    ''' Nominal definition of each standard, indexed by standard number minus one, captured on the
    ''' run with InitializeFlag set; later runs subtract it from the current definition to get the
    ''' perturbation applied to each thru. It starts with a single empty slot, so a run that
    ''' perturbs before any initializing run has no baseline.
    ''' </summary>
    Dim InitialModels(0) As RealMatrix

    ''' <summary>
    ''' Reads myCalibrationModels, myCalibrationMeasurements, myCalibrationStdTypes and
    ''' myIgnoreCalibrationModels in step by index. On success it writes
    ''' Solution_&lt;SimulationCount&gt;.txt under myFinalResultsPath and replaces
    ''' MechanismList1.PreSolution; with too few equations it sets ErrorReport and FatalError and
    ''' returns without writing anything.
    ''' </summary>
    Public Sub RunCalibration(ByVal SimulationCount As Integer, ByVal myInitializeMenuFile As String, ByVal myRootPath As String, ByVal myFinalResultsPath As String, ByRef MechanismList1 As MechanismList)


        'This procedure runs the least squares (LS) calibration engine


        'First, define all the element vectors
        Dim numThru, numIso, numAtt As Integer
        ' A first counting pass sizes the per-type matrices: one row per frequency and one column
        ' per active standard of that type.
        numThru = 0
        numIso = 0
        numAtt = 0

        For i = 1 To myCalibrationModels.Count
            If myIgnoreCalibrationModels(i - 1) = False Then
                Select Case myCalibrationStdTypes(i - 1)
                    Case "Thru"
                        numThru = numThru + 1
                    Case "Termination (S21=S12=0)"
                        numIso = numIso + 1
                    Case "Attenuator"
                        numAtt = numAtt + 1
                End Select
            End If
        Next

        ' The names keep a 4x4 layout. T11/T31/T13/T33 hold the definition side and
        ' T12/T32/T14/T34 the measured side, with each column holding one standard as complex
        ' values built from Re/Im column pairs.
        Dim T11_thru As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numThru)
        Dim T12_thru As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numThru)
        Dim T31_thru As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numThru)
        Dim T32_thru As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numThru)
        Dim T13_thru As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numThru)
        Dim T14_thru As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numThru)
        Dim T33_thru As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numThru)
        Dim T34_thru As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numThru)
        Dim S11m_iso As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numIso)
        Dim S12m_iso As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numIso)
        Dim S22m_iso As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numIso)
        Dim S21m_iso As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numIso)
        Dim T11_att As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numAtt)
        Dim T12_att As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numAtt)
        Dim T31_att As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numAtt)
        Dim T32_att As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numAtt)
        Dim T13_att As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numAtt)
        Dim T14_att As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numAtt)
        Dim T33_att As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numAtt)
        Dim T34_att As New ComplexMatrix(MechanismList1.FrequencyList.NRows, numAtt)


        ' Resizes only on the initializing run, which clears any earlier baselines; other runs
        ' keep what that run stored.
        If MechanismList1.InitializeFlag Then
            ReDim InitialModels(myCalibrationModels.Count - 1)
        End If

        '***** INPUTS *****
        Dim VNA_Meas As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p") 'Used in getSParams
        VNA_Meas.Vector(1) = MechanismList1.FrequencyList
        VNA_Meas.InitializeAsSParams()

        '***** GET EACH STANDARD MEASURED BY THE VNA *****
        Dim thr_cnt As Integer = 0
        Dim iso_cnt As Integer = 0
        Dim att_cnt As Integer = 0

        'Store equivalent 4x4 of stadards
        For i = 1 To myCalibrationModels.Count 'NOTE: i represents the actual standard number

            If myIgnoreCalibrationModels(i - 1) = False Then 'Make sure that the standard is to be used in the calibration

                Select Case myCalibrationStdTypes(i - 1)
                    Case "Thru"
                        thr_cnt = thr_cnt + 1
                        For f As Integer = 1 To T11_thru.NRows
                            ' The thru definition is fixed rather than read from the model: zero
                            ' reflection and unit transmission, which gives the 2x2 matrix
                            ' [[0,1],[1,0]] at each frequency.
                            T11_thru(f, thr_cnt) = toComplex(0, 0) : T31_thru(f, thr_cnt) = toComplex(1, 0) : T13_thru(f, thr_cnt) = toComplex(1, 0) : T33_thru(f, thr_cnt) = toComplex(0, 0)
                        Next
                        'Measured T-Parameters of thru

                        VNA_Meas = myCalibrationMeasurements(i - 1).getSParams(MechanismList1)
                        ' On the initializing run the model definition is only stored. On other
                        ' runs the thru data is corrected, shifted by how far the current thru
                        ' definition differs from the stored nominal one, and then returned to raw
                        ' form, so model perturbations reach the measured thru.
                        If MechanismList1.InitializeFlag Then
                            InitialModels(i - 1) = EquivalentDefinition(myCalibrationModels(i - 1), MechanismList1, -1, -1)
                        Else
                            VNA_Meas.Calibrate(MechanismList1, InternalCrosstalkModel)
                            Dim VNA_Meas_Corrected As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
                            VNA_Meas_Corrected = VNA_Meas + (EquivalentDefinition(myCalibrationModels(i - 1), MechanismList1, -1, -1) - InitialModels(i - 1))
                            VNA_Meas_Corrected.Vector(1) = MechanismList1.FrequencyList
                            VNA_Meas_Corrected.DataType = ".s2p"
                            VNA_Meas = VNA_Meas_Corrected
                            VNA_Meas.UnCalibrate(MechanismList1, InternalCrosstalkModel)
                        End If
                        ' Switch-term correction is applied to the raw data before it is split
                        ' into parameters, for thru, termination and attenuator alike.
                        VNA_Meas = VNA_Meas.SwitchTermCorrection(VNA_Meas, MechanismList1)


                        ' Each column pair (2-3, 4-5, 6-7, 8-9) of the nine-column matrix is
                        ' joined into one complex vector as Re + j*Im.
                        T12_thru.Vector(thr_cnt) = CType(VNA_Meas.Vector(2), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(3)
                        T32_thru.Vector(thr_cnt) = CType(VNA_Meas.Vector(4), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(5)
                        T14_thru.Vector(thr_cnt) = CType(VNA_Meas.Vector(6), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(7)
                        T34_thru.Vector(thr_cnt) = CType(VNA_Meas.Vector(8), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(9)

                    Case "Termination (S21=S12=0)"

                        iso_cnt = iso_cnt + 1
                        ' For a termination, the model's two reflections (columns 2-3 and 8-9) go
                        ' to S11m/S22m, and the measured values from the same columns go to
                        ' S12m/S21m. The transmission columns are not used.
                        VNA_Meas = EquivalentDefinition(myCalibrationModels(i - 1), MechanismList1, -1, -1)
                        S11m_iso.Vector(iso_cnt) = CType(VNA_Meas.Vector(2), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(3)
                        S22m_iso.Vector(iso_cnt) = CType(VNA_Meas.Vector(8), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(9)

                        VNA_Meas = myCalibrationMeasurements(i - 1).getSParams(MechanismList1)
                        VNA_Meas = VNA_Meas.SwitchTermCorrection(VNA_Meas, MechanismList1)

                        S12m_iso.Vector(iso_cnt) = CType(VNA_Meas.Vector(2), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(3)
                        S21m_iso.Vector(iso_cnt) = CType(VNA_Meas.Vector(8), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(9)

                    Case "Attenuator"

                        att_cnt = att_cnt + 1
                        ' For an attenuator, all four model parameters go to the definition-side
                        ' columns and all four measured ones go to the measured side.
                        VNA_Meas = EquivalentDefinition(myCalibrationModels(i - 1), MechanismList1, -1, -1)
                        T11_att.Vector(att_cnt) = CType(VNA_Meas.Vector(2), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(3)
                        T31_att.Vector(att_cnt) = CType(VNA_Meas.Vector(4), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(5)
                        T13_att.Vector(att_cnt) = CType(VNA_Meas.Vector(6), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(7)
                        T33_att.Vector(att_cnt) = CType(VNA_Meas.Vector(8), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(9)

                        VNA_Meas = myCalibrationMeasurements(i - 1).getSParams(MechanismList1)
                        VNA_Meas = VNA_Meas.SwitchTermCorrection(VNA_Meas, MechanismList1)


                        T12_att.Vector(att_cnt) = CType(VNA_Meas.Vector(2), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(3)
                        T32_att.Vector(att_cnt) = CType(VNA_Meas.Vector(4), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(5)
                        T14_att.Vector(att_cnt) = CType(VNA_Meas.Vector(6), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(7)
                        T34_att.Vector(att_cnt) = CType(VNA_Meas.Vector(8), ComplexMatrix) + toComplex(0, 1) * VNA_Meas.Vector(9)

                End Select
            End If
        Next


        '########### BUILD EQUATIONS ############################
        'The following part of the code forms a system of equations that looks like:
        ' M x = N
        ' We can solve for the 3 unknowns in x using least squares
        ' x (for a single frequency point) = (3 x 1) matrix
        ' N (for a given frequency) =     (4*#Attenuators + 2*#Isolations) x 1          matrix
        ' M (for a given frequency) = (4*#Attenuators + 2*#Isolations) x 3     matrix

        'Administrative parameters
        Dim numEquations As Integer = (att_cnt * 4 + iso_cnt * 2)  '4 per attenuator, 2 per isolation

        ' Three unknowns need at least three equations. For example, a single termination pair
        ' gives 2 and stops here, while two terminations give 4, one attenuator gives 4, and one
        ' attenuator plus one termination give 6.
        If (numEquations < 3) Then
            MsgBox("Error: There are not enough standards to compute the error boxes.", vbExclamation, "CalEng_SOL:RunCalibration")
            MechanismList1.ErrorReport = "Error: There are not enough standards to compute the error boxes."
            MechanismList1.FatalError = True
            Exit Sub
        End If

        ' inside this subroutine, this is the output variables
        Dim F_EB1_vs_f_RM As New RealMatrix(MechanismList1.FrequencyList.NRows, 41, ".solution") ' Used in the numerical codes
        ' Output rows are frequencies; column 1 is the frequency and columns 2 to 16 are filled
        ' per frequency below.
        F_EB1_vs_f_RM.Vector(1) = MechanismList1.FrequencyList
        Dim G_EB1_pointByPoint As New ComplexMatrix(2, 2)
        Dim G_EB2_pointByPoint As New ComplexMatrix(2, 2)
        Dim S_EB1 As New ComplexMatrix(2, 2)
        Dim S_EB2 As New ComplexMatrix(2, 2)
        Dim F_EB1_pointByPoint As New ComplexMatrix(2, 2)
        Dim F_EB2_pointByPoint As New ComplexMatrix(2, 2)
        Dim galpha As New ComplexMatrix(2, 2)
        Dim T_thru_pointByPoint As New ComplexMatrix(2, 2)
        Dim T_iso1_pointByPoint As New ComplexMatrix(2, 2)
        Dim M_LS As New ComplexMatrix(numEquations, 3)
        Dim Mconj As New ComplexMatrix(3, numEquations)
        Dim N As New ComplexMatrix(numEquations, 1)
        Dim A_LS As New ComplexMatrix(3, 1)
        Dim axb2 As New ComplexMatrix(2, 2)
        Dim T_alpha_2 As New ComplexMatrix(2, 2)
        Dim J As New ComplexMatrix(2, 2)
        ' Used as J*X*J, J reverses both the rows and the columns of a 2x2, switching a T-matrix
        ' between the two port orientations.
        J.Element(1, 1) = toComplex(0, 0)
        J.Element(2, 1) = toComplex(1, 0)
        J.Element(1, 2) = toComplex(1, 0)
        J.Element(2, 2) = toComplex(0, 0)
        Dim S_EB1_pointByPoint As New ComplexMatrix(2, 2)
        Dim S_EB2_pointByPoint As New ComplexMatrix(2, 2)
        Dim SQRT_NUM As Complex
        Dim SQRT_DEN As Complex

        '##################### BUILD EQUATIONS ############################################################
        For FreqIndex = 1 To MechanismList1.FrequencyList.NRows
            '**************LOOP THROUGH EACH FREQUENCY***************

            '###################### BUILD X ##################################################################
            'Loop through each Thru
            F_EB1_pointByPoint.Element(1, 1) = toComplex(0, 0)
            ' Both accumulators are reset at each frequency because the thru average below is
            ' built with +=.
            F_EB1_pointByPoint.Element(2, 1) = toComplex(0, 0)
            F_EB1_pointByPoint.Element(1, 2) = toComplex(0, 0)
            F_EB1_pointByPoint.Element(2, 2) = toComplex(0, 0)
            F_EB2_pointByPoint.Element(1, 1) = toComplex(0, 0)
            F_EB2_pointByPoint.Element(2, 1) = toComplex(0, 0)
            F_EB2_pointByPoint.Element(1, 2) = toComplex(0, 0)
            F_EB2_pointByPoint.Element(2, 2) = toComplex(0, 0)

            For jTHRU = 1 To numThru
                G_EB1_pointByPoint.Element(1, 1) = T11_thru.Element(FreqIndex, jTHRU)
                G_EB1_pointByPoint.Element(2, 1) = T31_thru.Element(FreqIndex, jTHRU)
                G_EB1_pointByPoint.Element(1, 2) = T13_thru.Element(FreqIndex, jTHRU)
                G_EB1_pointByPoint.Element(2, 2) = T33_thru.Element(FreqIndex, jTHRU)
                G_EB2_pointByPoint.Element(1, 1) = T12_thru.Element(FreqIndex, jTHRU)
                G_EB2_pointByPoint.Element(2, 1) = T32_thru.Element(FreqIndex, jTHRU)
                G_EB2_pointByPoint.Element(1, 2) = T14_thru.Element(FreqIndex, jTHRU)
                G_EB2_pointByPoint.Element(2, 2) = T34_thru.Element(FreqIndex, jTHRU)

                ' Averages T-matrices over all active thrus. F_EB2 is inverted afterwards, so at
                ' least one thru is needed; with none it stays zero.
                F_EB1_pointByPoint += TFromS(G_EB1_pointByPoint) / numThru
                F_EB2_pointByPoint += TFromS(G_EB2_pointByPoint) / numThru

            Next jTHRU

            ' galpha, the inverse of the averaged measured thru T-matrix, feeds the termination
            ' equations; the attenuator equations apply the same inverse inline.
            galpha = F_EB2_pointByPoint ^ -1

            '########## BUILD "M" MATRIX
            'Loop through each attenuator
            Dim eq As Integer = 1
            For jATT = 1 To numAtt
                S_EB1.Element(1, 1) = T11_att.Element(FreqIndex, jATT)
                S_EB1.Element(2, 1) = T31_att.Element(FreqIndex, jATT)
                S_EB1.Element(1, 2) = T13_att.Element(FreqIndex, jATT)
                S_EB1.Element(2, 2) = T33_att.Element(FreqIndex, jATT)

                S_EB2.Element(1, 1) = T12_att.Element(FreqIndex, jATT)
                S_EB2.Element(2, 1) = T32_att.Element(FreqIndex, jATT)
                S_EB2.Element(1, 2) = T14_att.Element(FreqIndex, jATT)
                S_EB2.Element(2, 2) = T34_att.Element(FreqIndex, jATT)

                ' Pairs the definition T-matrix with the measured T-matrix times the inverse thru.
                ' The four entries of their relation are linear in the three unknowns and give
                ' four rows starting at eq.
                T_thru_pointByPoint = TFromS(S_EB1)
                T_iso1_pointByPoint = TFromS(S_EB2) * F_EB2_pointByPoint ^ -1
                N.Element(eq + 0, 1) = T_thru_pointByPoint.Element(1, 1) - T_iso1_pointByPoint.Element(1, 1)
                N.Element(eq + 1, 1) = -T_iso1_pointByPoint.Element(2, 1)
                N.Element(eq + 2, 1) = T_thru_pointByPoint.Element(1, 2)
                N.Element(eq + 3, 1) = toComplex(0, 0)
                M_LS.Element(eq + 0, 1) = -T_thru_pointByPoint.Element(2, 1)
                M_LS.Element(eq + 1, 1) = toComplex(0, 0)
                M_LS.Element(eq + 2, 1) = T_iso1_pointByPoint.Element(1, 1) - T_thru_pointByPoint.Element(2, 2)
                M_LS.Element(eq + 3, 1) = T_iso1_pointByPoint.Element(2, 1)
                M_LS.Element(eq + 0, 2) = T_iso1_pointByPoint.Element(1, 2)
                M_LS.Element(eq + 1, 2) = T_iso1_pointByPoint.Element(2, 2) - T_thru_pointByPoint.Element(1, 1)
                M_LS.Element(eq + 2, 2) = toComplex(0, 0)
                M_LS.Element(eq + 3, 2) = -T_thru_pointByPoint.Element(1, 2)
                M_LS.Element(eq + 0, 3) = toComplex(0, 0)
                M_LS.Element(eq + 1, 3) = -T_thru_pointByPoint.Element(2, 1)
                M_LS.Element(eq + 2, 3) = T_iso1_pointByPoint.Element(1, 2)
                M_LS.Element(eq + 3, 3) = T_iso1_pointByPoint.Element(2, 2) - T_thru_pointByPoint.Element(2, 2)

                ' eq runs over rows 1 to numEquations: attenuators fill the first 4*numAtt rows
                ' and terminations fill the rest.
                eq = eq + 4 '4 equations are added for each attenuator
            Next
            'End of attenuators

            '####### FORMULATE EQUATIONS FOR THE ISOLATIONS
            For jISO = 1 To numIso
                ' Each termination adds two rows, one per port. The first uses the port-1 values
                ' directly, and the second carries the port-2 values through galpha.
                N.Element(eq + 0, 1) = -S11m_iso.Element(FreqIndex, jISO)
                N.Element(eq + 1, 1) = galpha.Element(2, 1) - S21m_iso.Element(FreqIndex, jISO) * galpha.Element(1, 1)
                M_LS.Element(eq + 0, 1) = toComplex(1, 0)
                M_LS.Element(eq + 1, 1) = S22m_iso.Element(FreqIndex, jISO) * (S21m_iso.Element(FreqIndex, jISO) * galpha.Element(1, 1) - galpha.Element(2, 1))
                M_LS.Element(eq + 0, 2) = -S11m_iso.Element(FreqIndex, jISO) * S12m_iso.Element(FreqIndex, jISO)
                M_LS.Element(eq + 1, 2) = S21m_iso.Element(FreqIndex, jISO) * galpha.Element(1, 2) - galpha.Element(2, 2)
                M_LS.Element(eq + 0, 3) = -S12m_iso.Element(FreqIndex, jISO)
                M_LS.Element(eq + 1, 3) = S22m_iso.Element(FreqIndex, jISO) * (S21m_iso.Element(FreqIndex, jISO) * galpha.Element(1, 2) - galpha.Element(2, 2))
                eq = eq + 2
            Next

            'This is the part where we solve M x = N for x using least squares
            Mconj = ConjTranspose(M_LS)
            ' Normal-equation solution x = (M^H M)^-1 M^H N. It needs M^H M to be invertible,
            ' which requires rows that are independent, not merely three or more of them.
            A_LS = ((Mconj * M_LS) ^ -1) * (Mconj * N)

            ' With unknowns a1, a2, a3, the matrix [[1,a1],[a2,a3]] is divided by sqrt(a3 -
            ' a1*a2), so its determinant becomes 1. For example, a1=0, a2=0, a3=4 gives
            ' [[0.5,0],[0,2]], whose determinant is 1. The square root leaves a sign ambiguity
            ' that the sign checks below resolve.
            axb2.Element(1, 1) = 1 / Sqrt(A_LS.Element(3, 1) - A_LS.Element(1, 1) * A_LS.Element(2, 1))
            axb2.Element(2, 1) = A_LS.Element(2, 1) / Sqrt(A_LS.Element(3, 1) - A_LS.Element(1, 1) * A_LS.Element(2, 1))
            axb2.Element(1, 2) = A_LS.Element(1, 1) / Sqrt(A_LS.Element(3, 1) - A_LS.Element(1, 1) * A_LS.Element(2, 1))
            axb2.Element(2, 2) = A_LS.Element(3, 1) / Sqrt(A_LS.Element(3, 1) - A_LS.Element(1, 1) * A_LS.Element(2, 1))

            ' The second box follows from the first through the thru inverse, with J flipping to
            ' the port-2 orientation before and after the inversion.
            T_alpha_2 = J * galpha * axb2 * J

            Dim T_alpha_2_INV As ComplexMatrix = J * (T_alpha_2 ^ -1) * J

            '############ CONVERT X BACK TO S-PARAMETERS
            S_EB1_pointByPoint = SFromT(axb2)
            S_EB2_pointByPoint = SFromT(T_alpha_2_INV)

            ' Runs only on a second-tier presolution pass. The phase of S_EB1(2,1) is compared
            ' with that of a line of FixtureLength1, -2*pi*f*L/c, where f in GHz is scaled to Hz,
            ' the length is scaled by 10^-2, and c is in m/s.
            If (MechanismList1.PreSolutionFlag = "True") AndAlso (MechanismList1.SecondtierCalibration) Then
                Dim FLs As New RealMatrix(2, 1, "")
                FLs.Element(1, 1) = MechanismList1.FixtureLength1
                FLs.Element(2, 1) = MechanismList1.FixtureLength2
                Dim phi1 As Double = Arg(S_EB1_pointByPoint.Element(2, 1))

                Dim phi1theory As Double = -2 * Math.PI * MechanismList1.FrequencyList.Element(FreqIndex, 1) * 10 ^ 9 * FLs.Element(1, 1) * 10 ^ -2 / 299792458.0

                ' CLng rounds the phase difference in units of pi, and an odd result means the
                ' boxes are off by about 180 degrees, so all four transmission terms flip. For
                ' example, phi1=3.0 and phi1theory=-0.1 give 3.1/pi ≈ 0.99, which rounds to 1
                ' (odd), so the signs flip.
                If (Math.Abs(CLng((phi1 - phi1theory) / Math.PI)) Mod 2 = 1) Then
                    S_EB1_pointByPoint.Element(1, 2) = -S_EB1_pointByPoint.Element(1, 2)
                    S_EB1_pointByPoint.Element(2, 1) = -S_EB1_pointByPoint.Element(2, 1)
                    S_EB2_pointByPoint.Element(1, 2) = -S_EB2_pointByPoint.Element(1, 2)
                    S_EB2_pointByPoint.Element(2, 1) = -S_EB2_pointByPoint.Element(2, 1)
                End If

                Dim phi2theory As Double = -2 * Math.PI * MechanismList1.FrequencyList.Element(FreqIndex, 1) * 10 ^ 9 * FLs.Element(2, 1) * 10 ^ -2 / 299792458.0

                ' Port 2 is only checked, never flipped: a negative real part after removing the
                ' expected phase writes a message, and each later frequency with a discrepancy
                ' overwrites the earlier one.
                If ((S_EB2_pointByPoint.Element(1, 2) / Exp(toComplex(0, phi2theory))).Re < 0) Then
                    MechanismList1.ErrorReport = "Sign discrepancy in nominal S2(1,2) at " & MechanismList1.FrequencyList.Element(FreqIndex, 1).ToString & " GHz!"
                End If

                If ((S_EB2_pointByPoint.Element(2, 1) / Exp(toComplex(0, phi2theory))).Re < 0) Then
                    MechanismList1.ErrorReport = "Sign discrepancy in nominal S2(2,1) at " & MechanismList1.FrequencyList.Element(FreqIndex, 1).ToString & " GHz!"
                End If
            End If

            ' The product of these two roots equals S21 up to sign. If the real part of
            ' S21/(DEN*NUM) is negative the product is -S21, so NUM is negated to make DEN*NUM
            ' equal S21.
            SQRT_NUM = Sqrt(S_EB2_pointByPoint.Element(2, 1) / S_EB2_pointByPoint.Element(1, 2))
            SQRT_DEN = Sqrt(S_EB2_pointByPoint.Element(2, 1) * S_EB2_pointByPoint.Element(1, 2))
            If (Re(S_EB2_pointByPoint.Element(2, 1) / (SQRT_DEN * SQRT_NUM)) < 0) Then
                SQRT_NUM = -SQRT_NUM
            End If

            'Convert from 2x2 s-parameter to 4x4

            F_EB1_vs_f_RM.Element(FreqIndex, 2) = Re(S_EB1_pointByPoint.Element(1, 1))
            ' Columns 2-11 hold the reflections of both boxes and S_EB1(2,1) as Re/Im pairs; the
            ' transmission of S_EB2 is stored only through the two roots in columns 12-15.
            F_EB1_vs_f_RM.Element(FreqIndex, 3) = Im(S_EB1_pointByPoint.Element(1, 1))
            F_EB1_vs_f_RM.Element(FreqIndex, 4) = Re(S_EB1_pointByPoint.Element(2, 2))
            F_EB1_vs_f_RM.Element(FreqIndex, 5) = Im(S_EB1_pointByPoint.Element(2, 2))
            F_EB1_vs_f_RM.Element(FreqIndex, 6) = Re(S_EB1_pointByPoint.Element(2, 1))
            F_EB1_vs_f_RM.Element(FreqIndex, 7) = Im(S_EB1_pointByPoint.Element(2, 1))
            F_EB1_vs_f_RM.Element(FreqIndex, 8) = Re(S_EB2_pointByPoint.Element(1, 1))
            F_EB1_vs_f_RM.Element(FreqIndex, 9) = Im(S_EB2_pointByPoint.Element(1, 1))
            F_EB1_vs_f_RM.Element(FreqIndex, 10) = Re(S_EB2_pointByPoint.Element(2, 2))
            F_EB1_vs_f_RM.Element(FreqIndex, 11) = Im(S_EB2_pointByPoint.Element(2, 2))
            F_EB1_vs_f_RM.Element(FreqIndex, 12) = Re(SQRT_DEN)
            F_EB1_vs_f_RM.Element(FreqIndex, 13) = Im(SQRT_DEN)
            F_EB1_vs_f_RM.Element(FreqIndex, 14) = Re(SQRT_NUM)
            F_EB1_vs_f_RM.Element(FreqIndex, 15) = Im(SQRT_NUM)

            ' Column 16 is set to 1 at every frequency.
            F_EB1_vs_f_RM.Element(FreqIndex, 16) = 1.0#
        Next

        Dim phaseEB1 As Complex

        ' When PreSolutionFlag is "False", each frequency's S_EB1(2,1) is aligned to columns 6-7
        ' of the stored PreSolution: a negative real part of their ratio flips columns 6-7 and the
        ' root in 14-15. The flag is compared as a string, so any value other than "True" or
        ' "False" skips both sign steps.
        If MechanismList1.PreSolutionFlag = "False" Then
            Dim presoli As New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".solution")
            presoli = MechanismList1.PreSolution
            For i = 1 To MechanismList1.FrequencyList.NRows
                phaseEB1 = toComplex(presoli.Element(i, 6), presoli.Element(i, 7))

                If (Re((toComplex(F_EB1_vs_f_RM.Element(i, 6), F_EB1_vs_f_RM.Element(i, 7))) / phaseEB1) < 0.0) Then
                    F_EB1_vs_f_RM.Element(i, 6) = -F_EB1_vs_f_RM.Element(i, 6)
                    F_EB1_vs_f_RM.Element(i, 7) = -F_EB1_vs_f_RM.Element(i, 7)
                    F_EB1_vs_f_RM.Element(i, 14) = -F_EB1_vs_f_RM.Element(i, 14)
                    F_EB1_vs_f_RM.Element(i, 15) = -F_EB1_vs_f_RM.Element(i, 15)
                End If
            Next
        End If

        ' The file is written and then read back as a 4x4 S-parameter matrix, which becomes the
        ' PreSolution that later runs align against.
        Dim solutionfile1 As String = myFinalResultsPath & "\Solution_" & SimulationCount.ToString & ".txt"
        Write(F_EB1_vs_f_RM, solutionfile1, Nothing)

        'Read in as S4p and save as pre-solution.

        Dim F_EB1_vs_f_S4p As New RealMatrix(MechanismList1.FrequencyList.NRows, 33, ".s4p")
        F_EB1_vs_f_S4p.Read4x4SEfromSolutionVector(solutionfile1)
        MechanismList1.PreSolution = F_EB1_vs_f_S4p
    End Sub


    ''' <summary>
    ''' There is nothing to set up here, which matches MenuNeeded returning False.
    ''' </summary>
    Public Sub InitializeMenu(ByVal InitalizeDirectory As String, ByVal InitializeMenu As Integer, ByVal MechanismList1 As MechanismList)

    End Sub
End Class
