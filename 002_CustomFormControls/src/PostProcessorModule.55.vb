' Post-processor classes that a host drives through a shared set of descriptor properties (title,
' input names, file extensions, pull-down lists, output names) and, where shown, a getRealMatrix
' computation. Post_ThreeAntennaMethod_Gain takes three pair-transmission measurements, three
' connector-to-phase-center lengths and optional pair phase centers. Per frequency it combines
' these into each antenna's gain product, then passes each product through CalcSignGain to get a
' sign-resolved square root as a nine-column two-port matrix. Pull-down choices must be stored
' through setPullDownSelections before getRealMatrix runs, because they decide which reflection
' columns are read. Post_PairGain adds helpers that evaluate fitted coefficient columns, and
' Post_PairGainMatLab here supplies only descriptors.
Imports Agilent.SA.Vsa
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports Agilent.SA.Vsa.Data
Imports Microsoft.VisualBasic
Imports Agilent.SA.Vsa.UI
Imports Agilent.SA.Vsa.Display
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports Complex_Number_Class.ComplexFunction
Imports Complex_Number_Class.EigenValueEigenVector
Imports System.IO

Partial Public Module PostProcessorModule

    Partial Public Class Post_PairGain
        Implements ICloneable

        ''' <summary>
        ''' Evaluates the coefficient column p as a series in 1/r, p(1) + p(2)/r + p(3)/r^2 + ...,
        ''' and then shapes the result by the first pull-down selection. For example, with p = {2;
        ''' 4} and r = 2 the sum is 2 + 4/2 = 4. r must be nonzero, because both the series and the
        ''' phase term divide by it.
        ''' </summary>
        Private Function getFit(ByVal r As Double, ByVal k0 As Double, ByRef p As ComplexMatrix) As Complex
            Dim sum As New Complex(0, 0)
            Dim result As New Complex(0, 0)
            ' Propagation factor exp(-j*k0*r)/r, applied only on the complex branch below.
            Dim phase As Complex = modComplexFunctions.Exp(toComplex(0, -k0 * r)) / r

            ' Only column 1 of p is read, with 1-based rows. A p with no rows leaves sum at zero.
            For i = 1 To p.NRows
                sum += p.Element(i, 1) / r ^ (i - 1)
            Next

            ' Selections up to 5 return the complex series times the phase factor. Higher
            ' selections return the real value sqrt(|sum|/r^2). Continuing the example,
            ' sqrt(|4/4|) = 1.
            If myPullDownSelection1 <= 5 Then
                result = sum * phase
            Else
                result = System.Math.Sqrt(modComplexFunctions.Abs(sum / (r * r)))
            End If

            Return result
        End Function

        ''' <summary>
        ''' Uses the same 1/r series as getFit but scales it by the caller's S21fac instead of the
        ''' phase factor, and it ignores the pull-down selection.
        ''' </summary>
        Private Function getFitFac(ByVal r As Double, ByVal k0 As Double, ByRef p As ComplexMatrix, ByVal S21fac As Complex) As Complex
            Dim sum As New Complex(0, 0)

            For i = 1 To p.NRows
                sum += p.Element(i, 1) / r ^ (i - 1)
            Next

            Return S21fac * sum
        End Function

        ''' <summary>
        ''' Straight line p(1) + p(2)*r, so p needs at least two rows.
        ''' </summary>
        Private Function getLinFit(ByVal r As Double, ByRef p As ComplexMatrix) As Complex
            Return p.Element(1, 1) + p.Element(2, 1) * r
        End Function

        ''' <summary>
        ''' Empty text gives 0. Other text goes through CDbl, which throws InvalidCastException when
        ''' the text is not numeric. Text must not be Nothing, since Length is read first.
        ''' </summary>
        Private Function CDblFromText(ByVal Text As String) As Double
            Dim value As Double = 0
            If Text.Length > 0 Then
                value = CDbl(Text)
            End If
            Return value
        End Function

    End Class


    ''' <summary>
    ''' Marked Serializable so that Clone can copy the whole object through a binary round trip.
    ''' </summary>
    <Serializable()> Public Class Post_ThreeAntennaMethod_Gain
        Implements ICloneable

        ''' <summary>
        ''' Each selection stays -1 until setPullDownSelections runs. getRealMatrix treats any value
        ''' other than 0, including -1, as the second list choice.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Private FileExtensions As String()
        Private myFirst As Boolean = True
        Private myFirst2 As Boolean = True
        Private mySP1init, mySP2init As New RealMatrix

        ''' <summary>
        ''' Gives a deep copy by serializing to memory and reading it back. Every field must
        ''' therefore be serializable.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim mstream As New MemoryStream()
            Dim bin As New BinaryFormatter()
            bin.Serialize(mstream, Me)
            ' Rewinds the stream, because Deserialize reads from the current position, which is
            ' the end after Serialize.
            mstream.Seek(0, SeekOrigin.Begin)
            Return bin.Deserialize(mstream)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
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

        ''' <summary>
        ''' One flag per pull-down list, and all three are False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property


        Public ReadOnly Property getNameList() As String()
            Get
                ' The nine entries are in the same order as MechValues indices 0 to 8 in
                ' getRealMatrix: three pair measurements, three lengths, then three pair phase
                ' centers.
                Return {"AB Antenna Pair Gain S-Parameters [unitless] (.meas)", "BC Antenna Pair Gain S-Parameters [unitless] (.meas)", "AC Antenna Pair Gain S-Parameters [unitless] (.meas)", "Antenna A length from connector to phase center [m] (.parameter)", "Antenna B length from connector to phase center [m] (.parameter)", "Antenna C length from connector to phase center [m] (.parameter)", "AB Pair Phase Center [m] (.variables)", "BC Pair Phase Center [m] (.variables)", "AC Pair Phase Center [m] (.variables)"}
            End Get
        End Property


        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".parameter", ".meas", ".s2p", ".sumofparameters", ".model", ".cascade", ".variables"}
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
        ''' Index 0 reads antenna A's reflection from S11 of the AB file and B's from S22. Index 1
        ''' swaps them. The other two lists work the same way for their pairs.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return {"AB Port 1 = A", "AB Port 1 = B"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return {"BC Port 1 = B", "BC Port 1 = C"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return {"AC Port 1 = A", "AC Port 1 = C"}
            End Get
        End Property

        ''' <summary>
        ''' value must hold at least three entries, or indexing throws IndexOutOfRangeException.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                ' Four slots are allocated, and index 2 is left Nothing.
                Dim myStr(3) As String

                myStr(0) = "This post processor implements the three-antenna method to calculate the individual gains of three antennas from their pair-gain measurements."
                myStr(1) = ""
                myStr(3) = "Written by Jane Doe and John Roe."
                Return myStr
            End Get
        End Property

        ''' <summary>
        ''' Matches the nine-column layout that CalcSignGain writes.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim myStr As String

                myStr = "Calculate the gain of three antennas from their pair gain data"

                Return myStr
            End Get
        End Property

        ''' <summary>
        ''' Takes the square root of each gain product in GP (columns: frequency, real, imaginary)
        ''' and picks the root's sign from the phase expected for the electrical length x. Rows are
        ''' filled as frequency, S11 from the averaged reflection, the signed root in both S21 and
        ''' S12, and S22 as zero. length is ByRef and is overwritten, so the caller passes a copy.
        ''' </summary>
        Private Function CalcSignGain(ByVal GP As RealMatrix, ByVal S11 As ComplexMatrix, ByRef length As Double) As RealMatrix

            Dim NFreq As Integer = GP.NRows
            Dim x As Double = length
            ' Must equal the c used for k0 in getRealMatrix, since both turn frequency and length
            ' into phase.
            Dim c As Double = 0.299792
            Dim result As New RealMatrix(NFreq, 9, ".s2p")

            For i = 1 To NFreq

                Dim frequency As Double = GP.Element(i, 1)
                ' Modulus of the complex square root gives only the principal root, so its sign
                ' can be off by pi. That ambiguity is what the branch below resolves.
                Dim S21 As Complex = modComplexFunctions.Sqrt(toComplex(GP.Element(i, 2), GP.Element(i, 3)))

                ' A zero length skips sign resolution. Because x is only updated in the other
                ' branch, it stays zero and every row keeps the principal root.
                If x = 0 Then

                    result.Element(i, 1) = frequency
                    result.Element(i, 2) = modComplexFunctions.Re(S11.Element(i, 1))
                    result.Element(i, 3) = modComplexFunctions.Im(S11.Element(i, 1))
                    result.Element(i, 4) = S21.Re
                    result.Element(i, 5) = S21.Im
                    result.Element(i, 6) = S21.Re
                    result.Element(i, 7) = S21.Im
                    result.Element(i, 8) = 0
                    result.Element(i, 9) = 0

                Else

                    Dim Arg As Double = modComplexFunctions.Arg(S21)
                    Dim Delta As Double = -x * frequency * 2 * System.Math.PI / c
                    ' Counts whole multiples of pi between the measured and expected phase. CInt
                    ' rounds to the nearest integer. Example: Arg = 0.1 and Delta = -3.0 give
                    ' (3.1)/pi = 0.99, so p = 1, and Arg2 = 0.1 - pi = -3.04.
                    Dim p As Integer = CInt((Arg - Delta) / System.Math.PI)
                    Dim Arg2 As Double = Arg - p * System.Math.PI
                    Dim j As Integer
                    ' An odd p means the principal root is pi away from the expected phase, so S21
                    ' is negated. For negative odd p, DivRem returns -1, which still counts as
                    ' odd.
                    Math.DivRem(p, 2, j)
                    If j <> 0 Then
                        S21 = -S21
                    End If

                    result.Element(i, 1) = frequency
                    result.Element(i, 2) = modComplexFunctions.Re(S11.Element(i, 1))
                    result.Element(i, 3) = modComplexFunctions.Im(S11.Element(i, 1))
                    result.Element(i, 4) = S21.Re
                    result.Element(i, 5) = S21.Im
                    result.Element(i, 6) = S21.Re
                    result.Element(i, 7) = S21.Im
                    result.Element(i, 8) = 0
                    result.Element(i, 9) = 0

                    ' Re-derives the length from the unwrapped phase Arg2, so the next frequency
                    ' predicts its phase from this row's result. This divides by frequency, so a
                    ' zero frequency here yields a non-finite length.
                    x = -c * Arg2 / (frequency * 2 * System.Math.PI)

                End If

            Next

            Return result

        End Function


        ''' <summary>
        ''' Same order as the array getRealMatrix returns: three gain products, three signed
        ''' two-port matrices, three phase-center tables.
        ''' </summary>
        Public ReadOnly Property GetOutputNames() As String()
            Get
                Return {"\Power_Gain_A", "\Power_Gain_B", "\Power_Gain_C", "\Signal_Matrix_A", "\Signal_Matrix_B", "\Signal_Matrix_C", "\Phase_Center_A", "\Phase_Center_B", "\Phase_Center_C"}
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

        ''' <summary>
        ''' MechValues(0..2) are the AB, BC and AC pair measurements in two-port layout: frequency,
        ''' S11, S21, S12, S22 as real/imaginary pairs. MechValues(3..5) are scalar lengths, and
        ''' MechValues(6..8) are the optional pair phase centers. The frequencies and row count come
        ''' from the AB file alone, so the other inputs need at least as many rows in the same
        ''' order.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim SP1 As RealMatrix = MechValues(0).GetSParams(MechanismList1)
            Dim SP2 As RealMatrix = MechValues(1).GetSParams(MechanismList1)
            Dim SP3 As RealMatrix = MechValues(2).GetSParams(MechanismList1)
            Dim length1 As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim length2 As Double = MechValues(4).MechanismValue(MechanismList1)
            Dim length3 As Double = MechValues(5).MechanismValue(MechanismList1)

            Dim inputL1L2, inputS1S2, inputL2L1 As RealMatrix

            ' Only index 6 is checked. When it is absent, placeholder matrices with zero in column
            ' 2 make every phase center zero. When it is present, indices 7 and 8 must also be
            ' present.
            If MechValues(6) Is Nothing Then

                inputL1L2 = New RealMatrix(SP1.NRows, 2, "")
                inputS1S2 = New RealMatrix(SP1.NRows, 2, "")
                inputL2L1 = New RealMatrix(SP1.NRows, 2, "")
                inputL1L2.Element(1, 1) = 1
                inputS1S2.Element(1, 1) = 1
                inputL2L1.Element(1, 1) = 1

            Else

                inputL1L2 = MechValues(6).GetSParams(MechanismList1)
                inputS1S2 = MechValues(7).GetSParams(MechanismList1)
                inputL2L1 = MechValues(8).GetSParams(MechanismList1)

            End If

            Dim NFreq As Integer = SP1.NRows

            Dim PS11init As New RealMatrix(NFreq, 3, ".complex")
            Dim PS22init As New RealMatrix(NFreq, 3, ".complex")
            Dim PS33init As New RealMatrix(NFreq, 3, ".complex")
            Dim GPs As New RealMatrix(NFreq, 9, ".s2p")
            Dim GPs2 As New RealMatrix(NFreq, 9, ".s2p")
            Dim GPs3 As New RealMatrix(NFreq, 9, ".s2p")
            Dim PhsCtr As New RealMatrix(NFreq, 2, ".variables")
            Dim PhsCtr2 As New RealMatrix(NFreq, 2, ".variables")
            Dim PhsCtr3 As New RealMatrix(NFreq, 2, ".variables")
            Dim S11 As New ComplexMatrix(NFreq, 1)
            Dim S22 As New ComplexMatrix(NFreq, 1)
            Dim S33 As New ComplexMatrix(NFreq, 1)
            Dim c As Double = 0.299792
            ' Copies are used because CalcSignGain overwrites its length argument.
            Dim length12, length22, length32 As Double
            length12 = length1
            length22 = length2
            length32 = length3

            ' Each pair gets the column of the reflection for each of its two antennas: 2 for S11,
            ' 8 for S22. The pair's pull-down selection decides which antenna is on port 1.
            Dim col1, col2, col3, col12, col22, col32 As Integer
            If myPullDownSelection1 = 0 Then
                col1 = 2
                col2 = 8
            Else
                col1 = 8
                col2 = 2
            End If

            If myPullDownSelection2 = 0 Then
                col12 = 2
                col22 = 8
            Else
                col12 = 8
                col22 = 2
            End If

            If myPullDownSelection3 = 0 Then
                col3 = 2
                col32 = 8
            Else
                col3 = 8
                col32 = 2
            End If

            For i = 1 To NFreq

                Dim S212 As Complex = New Complex(SP1.Element(i, 4), SP1.Element(i, 5))
                Dim S322 As Complex = New Complex(SP2.Element(i, 4), SP2.Element(i, 5))
                Dim S132 As Complex = New Complex(SP3.Element(i, 4), SP3.Element(i, 5))

                ' Each antenna's reflection is the average of its values in the two pair files it
                ' appears in: A from AB and AC, B from AB and BC, C from AC and BC.
                S11.Element(i, 1) = toComplex((SP1.Element(i, col1) + SP3.Element(i, col3)) / 2, (SP1.Element(i, col1 + 1) + SP3.Element(i, col3 + 1)) / 2)
                S22.Element(i, 1) = toComplex((SP1.Element(i, col2) + SP2.Element(i, col12)) / 2, (SP1.Element(i, col2 + 1) + SP2.Element(i, col12 + 1)) / 2)
                S33.Element(i, 1) = toComplex((SP3.Element(i, col32) + SP2.Element(i, col22)) / 2, (SP3.Element(i, col32 + 1) + SP2.Element(i, col22 + 1)) / 2)

                Dim freq As Double = SP1.Element(i, 1)
                Dim k0 As Double = 4 * System.Math.PI * freq / c

                Dim GP12, GP22, GP32 As New Complex

                ' Three-antenna combination: each antenna's product uses the two pairs that
                ' contain it, divided by the pair that does not. For example, magnitudes 0.1 (AB),
                ' 0.2 (BC) and 0.4 (AC) give k0*0.1*0.4/0.2 = 0.2*k0 for A. The divisor
                ' transmission must be nonzero.
                GP12 = k0 * S212 * S132 / S322
                GP22 = k0 * S212 * S322 / S132
                GP32 = k0 * S322 * S132 / S212

                PS11init.Element(i, 1) = freq
                PS11init.Element(i, 2) = GP12.Re
                PS11init.Element(i, 3) = GP12.Im

                PS22init.Element(i, 1) = freq
                PS22init.Element(i, 2) = GP22.Re
                PS22init.Element(i, 3) = GP22.Im

                PS33init.Element(i, 1) = freq
                PS33init.Element(i, 2) = GP32.Re
                PS33init.Element(i, 3) = GP32.Im

                PhsCtr.Element(i, 1) = 1
                ' Splits the pair phase centers, where index 6 is AB, 7 is BC and 8 is AC, into
                ' per-antenna values. With AB = 0.5, BC = 0.7 and AC = 0.6, A = (0.5+0.6-0.7)/2 =
                ' 0.2, B = 0.3 and C = 0.4, and each pair sums back to its input.
                PhsCtr.Element(i, 2) = (inputL1L2.Element(i, 2) + inputL2L1.Element(i, 2) - inputS1S2.Element(i, 2)) / 2

                PhsCtr2.Element(i, 1) = 1
                PhsCtr2.Element(i, 2) = (inputL1L2.Element(i, 2) + inputS1S2.Element(i, 2) - inputL2L1.Element(i, 2)) / 2

                PhsCtr3.Element(i, 1) = 1
                PhsCtr3.Element(i, 2) = (inputS1S2.Element(i, 2) + inputL2L1.Element(i, 2) - inputL1L2.Element(i, 2)) / 2

            Next
            ' Each antenna's gain product is square-rooted with the sign set by that antenna's
            ' length.
            GPs = CalcSignGain(PS11init, S11, length12)
            GPs2 = CalcSignGain(PS22init, S22, length22)
            GPs3 = CalcSignGain(PS33init, S33, length32)

            ' Order must stay aligned with GetOutputNames.
            Return {PS11init, PS22init, PS33init, GPs, GPs2, GPs3, PhsCtr, PhsCtr2, PhsCtr3}

        End Function

    End Class

    Partial Public Class Post_PairGainMatLab

        ''' <summary>
        ''' Selections start at -1 and are replaced by setPullDownSelections.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        Private FileExtensions As String()
        Private myMatLabFileName As String = ""
        Private myMatLabPath As String = ""
        Private myFirst As Boolean = True
        Private myFirst2 As Boolean = True
        Private NFiles As Integer = 0
        Private mySP1init, mySP2init As New RealMatrix
        Private myMatLabInit As String = "", myMatLabMain As String = "", myMatLabSubs As String = ""

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property


        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return "Path to antenna measurements"
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property


        ''' <summary>
        ''' Nine input slots. Index 5 is the calibration error box.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"MatLab initialization program (.m)", "MatLab main program (.m)", "MatLab subroutines (.zip)", "Reflection coefficient of antenna 1 (.s1p, .s2p)", "Reflection coefficient of antenna 2 (.s1p, .s2p)", "VNA calibration error box (solution.meas, .s4p)", "Reversible systematic drift due to cable flex [phase/mm] (.parameter)", "Systematic position correction factor (.parameter)", "Other systematic errors..."}
            End Get
        End Property


        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".parameter", ".meas", ".m", ".s1p", ".s2p", ".sumofparameters", ".model", ".cascade", ".s4p", ".zip"}
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                ' The value 5 is the getNameList index of the calibration error-box entry, which
                ' the description names as the source of the default frequency list.
                Return 5
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Four choices that state which port each antenna's reflection, or each antenna, is
        ''' connected to.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Antenna reflection coefficients in port 1", "Antenna reflection coefficients in port 2", "Antenna 1 in port 1 Antenna 2 in port 2", "Antenna 1 in port 2 Antenna 2 in port 1"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return {"Add scattering-parameter errors", "Re-calibrate and add scattering-parameter errors"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return {"Use stored MatLab code", "Use passed MatLab code"}
            End Get
        End Property

        ''' <summary>
        ''' value must hold at least three entries.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                ' Four slots are allocated, and index 2 is left Nothing.
                Dim myStr(3) As String

                myStr(0) = "This post processor runs calculates the gain of antenna pairs from the code in the MatLab file."
                myStr(1) = "The default frequency list is determined from the VNA calibration errors, but can be over-ridden by checking the upper pull-down menu Run>Set input frequencies (or times)."
                myStr(3) = "Written by John Roe."
                Return myStr
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim myStr As String

                myStr = "Calculate the pair-gain of two antennas"

                Return myStr
            End Get
        End Property

        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Two outputs, the fit coefficients and the pair gain.
                Return {"\FitCoef", "\PairGain"}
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

    End Class

End Module
