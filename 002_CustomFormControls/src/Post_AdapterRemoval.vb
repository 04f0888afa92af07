' Converts 4x4 scattering-parameter calibration data into a 2x2 .s2p result, one row per
' frequency. Each input matrix must have 33 columns: a frequency column followed by 16 complex
' values stored as real/imaginary column pairs. The two-input classes build 2x2 matrices from
' fixed column pairs, cascade them as transfer matrices to remove one network from another, and
' convert back. The single-input class reads the 2x2 values directly. Every class then keeps the
' transmission sign continuous from one frequency to the next and forces S21 and S12 to their
' average; the settings classes also expose labels, pull-downs and a serialization-based Clone to
' the host.
Imports Complex_Number_Class

Partial Public Module PostProcessorModule
    Partial Public Class Post_AdapterRemoval
        Implements ICloneable

        ''' <summary>
        ''' Uses two inputs and combines both cascade directions into one averaged, sign-corrected,
        ''' reciprocal 2x2 result per frequency.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
                                      ByVal MultipleModelInput() As Object) As Object()
            ' The inputs are late-bound objects, so getSParams is resolved at run time and each
            ' result must convert to RealMatrix.
            Dim Matrix1 As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Matrix2 As RealMatrix = MechValues(1).getSParams(MechanismList1)

            ' 33 columns means one frequency column plus 16 complex entries stored as 32 real
            ' columns.
            If Matrix1.NCols <> 32 + 1 Then MechanismList1.ErrorReport = "The first input to the PELSALIO Adapter Post Processor was not a 4x4 scattering-parameter matrix"
            If Matrix2.NCols <> 32 + 1 Then MechanismList1.ErrorReport = "The second input to the PELSALIO Adapter Post Processor was not a 4x4 scattering-parameter matrix"
            ' A column-count failure is the only check here that sets FatalError and returns
            ' early, because the column indexes used below would not hold for other layouts.
            If Matrix1.NCols <> 32 + 1 Or Matrix2.NCols <> 32 + 1 Then
                MechanismList1.FatalError = True
                ' The first input goes back unchanged as the result, with the fatal flag telling
                ' the caller that no removal was done.
                Return ToArray(Matrix1)
            End If
            ' A row-count mismatch is only reported and processing continues, so the loops below
            ' still run over Matrix1's rows and also index Matrix2 with them.
            If Matrix2.NRows <> Matrix1.NRows Then MechanismList1.ErrorReport = "The first and second inputs to the PELSALIO Adapter Post Processor do not have the same number of rows"
            ' Compares column 1 (the frequency) row by row; a single differing row clears the
            ' flag, but this also only reports.
            Dim Freqs As Boolean = True
            For iFreq As Integer = 1 To Matrix1.NRows
                If Matrix1.Element(iFreq, 1) <> Matrix2.Element(iFreq, 1) Then Freqs = False
            Next
            If Freqs = False Then MechanismList1.ErrorReport = "The frequencies in the first and second inputs to the PELSALIO Adapter Removal Post Processor do not have the same inputs"

            ' Nine columns hold the frequency plus four complex 2x2 entries as real/imaginary
            ' pairs.
            Dim Results As New RealMatrix(Matrix1.NRows, 9, ".s2p")
            Dim CS1, CS2, CT2, CT1, CT As New ComplexMatrix(2, 2)

            ' The output frequencies are taken from the first input.
            Results.Vector(1) = Matrix1.Vector(1)
            ' S1 holds the previous frequency's transmission term and is seeded with 1+0j, so at
            ' the first frequency the sign test below reduces to checking whether Re(S21) < 0.
            Dim S1, S2 As Complex_Number_Class.Complex : S1 = New Complex(1.0, 0.0) : S2 = New Complex(1.0, 0.0)
            For iFreq As Integer = 1 To Matrix1.NRows

                ' Each 2x2 element is built from a real/imaginary column pair; this first set uses
                ' pairs 2-3, 18-19, 6-7 and 22-23. Both inputs are read from the same columns, so
                ' their matrices describe the same ports.
                CS1.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 2), Matrix1.Element(iFreq, 3))
                CS1.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 19 - 1), Matrix1.Element(iFreq, 20 - 1))
                CS1.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 7 - 1), Matrix1.Element(iFreq, 8 - 1))
                CS1.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 23 - 1), Matrix1.Element(iFreq, 24 - 1))

                CS2.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 2), Matrix2.Element(iFreq, 3))
                CS2.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 19 - 1), Matrix2.Element(iFreq, 20 - 1))
                CS2.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 7 - 1), Matrix2.Element(iFreq, 8 - 1))
                CS2.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 23 - 1), Matrix2.Element(iFreq, 24 - 1))

                ' Converting to transfer matrices lets cascaded networks be combined and separated
                ' by matrix multiplication and inversion.
                CT1 = Complex_Number_Class.modComplexFunctions.TFromS(CS1)
                CT2 = Complex_Number_Class.modComplexFunctions.TFromS(CS2)
                ' T1⁻¹·T2 is the cascade de-embedding form: the first input's network is stripped
                ' from the front of the second's, and the remainder is turned back into
                ' S-parameters.
                Dim CT12 As ComplexMatrix = Complex_Number_Class.modComplexFunctions.SFromT((CT1 ^ -1) * CT2)

                ' CS1 and CS2 are overwritten with a second set of column pairs (32-33, 16-17,
                ' 28-29, 12-13). This is safe because CT12 already holds the first estimate.
                CS1.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 2 + 30), Matrix1.Element(iFreq, 3 + 30))
                CS1.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 16), Matrix1.Element(iFreq, 17))
                CS1.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 28), Matrix1.Element(iFreq, 29))
                CS1.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 12), Matrix1.Element(iFreq, 13))

                CS2.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 2 + 30), Matrix2.Element(iFreq, 3 + 30))
                CS2.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 16), Matrix2.Element(iFreq, 17))
                CS2.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 28), Matrix2.Element(iFreq, 29))
                CS2.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 12), Matrix2.Element(iFreq, 13))

                CT1 = Complex_Number_Class.modComplexFunctions.TFromS(CS1)
                CT2 = Complex_Number_Class.modComplexFunctions.TFromS(CS2)
                ' The second estimate uses the opposite multiplication order, T1·T2⁻¹, which
                ' strips the network from the other side.
                CT = CT1 * CT2 ^ -1
                Dim CT21 As ComplexMatrix = Complex_Number_Class.modComplexFunctions.SFromT(CT)

                ' The two estimates are averaged element by element to form the final 2x2 matrix
                ' for this frequency.
                CT12 = 0.5 * (CT12 + CT21)
                ' Re(S21/S1) < 0 means the phase moved more than 90 degrees from the previous
                ' frequency. Example: S1 = 0.9+0.2j and S21 = -0.85-0.25j give a ratio of about
                ' -0.96-0.07j, so S21 and S12 both flip to keep the curve continuous.
                If (CT12.Element(2, 1) / S1).Re < 0 Then
                    CT12.Element(2, 1) = -CT12.Element(2, 1)
                    CT12.Element(1, 2) = -CT12.Element(1, 2)
                End If
                ' S1 is captured before S21 and S12 are averaged, so the next frequency is
                ' compared against the sign-corrected S21 alone.
                S1 = CT12.Element(2, 1)
                ' Averaging S21 with S12 and copying the mean into both enforces a reciprocal
                ' result.
                CT12.Element(2, 1) = 0.5 * (CT12.Element(2, 1) + CT12.Element(1, 2))
                CT12.Element(1, 2) = CT12.Element(2, 1)
                ' Stores this frequency's 2x2 matrix in row iFreq of the output.
                Results.SMatrix(iFreq) = CT12
            Next

            Return ToArray(Results)

        End Function
    End Class

    ''' <summary>
    ''' A settings-driven variant of the removal. The host reads its labels and pull-down lists,
    ''' sets selections through setPullDownSelections, and then calls getRealMatrix; pull-down 1
    ''' chooses which single cascade estimate is returned instead of their average.
    ''' </summary>
    <Serializable()> Public Class Post_AdapterRemoval_STD
        Implements ICloneable

        ''' <summary>
        ''' Only the first selection affects the computation; the other two and the text box
        ''' contents are stored but not read by getRealMatrix.
        ''' </summary>
        Private myPullDownSelection1 As Integer
        Private myPullDownSelection2 As Integer
        Private myPullDownSelection3 As Integer
        Private myTextBoxContents As String

        ''' <summary>
        ''' Runs the same validation, column mapping and per-frequency steps as the averaging
        ''' variant, except that step 139 picks one estimate instead of averaging them.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
                                      ByVal MultipleModelInput() As Object) As Object()
            Dim Matrix1 As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Matrix2 As RealMatrix = MechValues(1).getSParams(MechanismList1)

            If Matrix1.NCols <> 32 + 1 Then MechanismList1.ErrorReport = "The first input to the PELSALIO Adapter Post Processor was not a 4x4 scattering-parameter matrix"
            If Matrix2.NCols <> 32 + 1 Then MechanismList1.ErrorReport = "The second input to the PELSALIO Adapter Post Processor was not a 4x4 scattering-parameter matrix"
            If Matrix1.NCols <> 32 + 1 Or Matrix2.NCols <> 32 + 1 Then
                MechanismList1.FatalError = True
                Return ToArray(Matrix1)
            End If
            If Matrix2.NRows <> Matrix1.NRows Then MechanismList1.ErrorReport = "The first and second inputs to the PELSALIO Adapter Post Processor do not have the same number of rows"
            Dim Freqs As Boolean = True
            For iFreq As Integer = 1 To Matrix1.NRows
                If Matrix1.Element(iFreq, 1) <> Matrix2.Element(iFreq, 1) Then Freqs = False
            Next
            If Freqs = False Then MechanismList1.ErrorReport = "The frequencies in the first and second inputs to the PELSALIO Adapter Removal Post Processor do not have the same inputs"

            ' Same nine-column layout as the averaging variant: the frequency plus four complex
            ' entries.
            Dim Results As New RealMatrix(Matrix1.NRows, 9, ".s2p")
            ' CT_S is the working matrix for each frequency and is filled from whichever estimate
            ' the pull-down selects.
            Dim CS1, CS2, CT2, CT1, CT_S12, CT_S21, CT_S As New ComplexMatrix(2, 2)

            Results.Vector(1) = Matrix1.Vector(1)
            Dim S1, S2 As Complex_Number_Class.Complex : S1 = New Complex(1.0, 0.0) : S2 = New Complex(1.0, 0.0)
            For iFreq As Integer = 1 To Matrix1.NRows

                CS1.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 2), Matrix1.Element(iFreq, 3))
                CS1.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 19 - 1), Matrix1.Element(iFreq, 20 - 1))
                CS1.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 7 - 1), Matrix1.Element(iFreq, 8 - 1))
                CS1.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 23 - 1), Matrix1.Element(iFreq, 24 - 1))

                CS2.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 2), Matrix2.Element(iFreq, 3))
                CS2.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 19 - 1), Matrix2.Element(iFreq, 20 - 1))
                CS2.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 7 - 1), Matrix2.Element(iFreq, 8 - 1))
                CS2.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 23 - 1), Matrix2.Element(iFreq, 24 - 1))

                CT1 = Complex_Number_Class.modComplexFunctions.TFromS(CS1)
                CT2 = Complex_Number_Class.modComplexFunctions.TFromS(CS2)
                ' First estimate: T1⁻¹·T2 from the first set of column pairs.
                CT_S12 = Complex_Number_Class.modComplexFunctions.SFromT((CT1 ^ -1) * CT2)

                CS1.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 2 + 30), Matrix1.Element(iFreq, 3 + 30))
                CS1.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 16), Matrix1.Element(iFreq, 17))
                CS1.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 28), Matrix1.Element(iFreq, 29))
                CS1.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 12), Matrix1.Element(iFreq, 13))

                CS2.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 2 + 30), Matrix2.Element(iFreq, 3 + 30))
                CS2.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 16), Matrix2.Element(iFreq, 17))
                CS2.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 28), Matrix2.Element(iFreq, 29))
                CS2.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix2.Element(iFreq, 12), Matrix2.Element(iFreq, 13))

                CT1 = Complex_Number_Class.modComplexFunctions.TFromS(CS1)
                CT2 = Complex_Number_Class.modComplexFunctions.TFromS(CS2)
                ' This variant multiplies as T2·T1⁻¹, the reverse of the T1·T2⁻¹ order used in the
                ' averaging class.
                CT_S21 = Complex_Number_Class.modComplexFunctions.SFromT(CT2 * CT1 ^ -1)

                ' Selection 0 returns the T1⁻¹·T2 estimate and 1 returns the T2·T1⁻¹ one. Any
                ' other value, including the constructor's -1 default, fills nothing, so CT_S
                ' keeps its earlier contents.
                Select Case myPullDownSelection1
                    Case 0 : CT_S.Fill(CT_S12)
                    Case 1 : CT_S.Fill(CT_S21)
                End Select
                ' Same phase-continuity test as in the averaging class: S21 and S12 flip together
                ' when the real part of S21 divided by the previous S21 is negative.
                If (CT_S.Element(2, 1) / S1).Re < 0 Then
                    CT_S.Element(2, 1) = -CT_S.Element(2, 1)
                    CT_S.Element(1, 2) = -CT_S.Element(1, 2)
                End If
                ' The pre-average S21 becomes the reference for the next frequency.
                S1 = CT_S.Element(2, 1)
                ' Makes the result reciprocal by replacing S21 and S12 with their mean.
                CT_S.Element(2, 1) = 0.5 * (CT_S.Element(2, 1) + CT_S.Element(1, 2))
                CT_S.Element(1, 2) = CT_S.Element(2, 1)
                Results.SMatrix(iFreq) = CT_S
            Next

            Return ToArray(Results)

        End Function

        ''' <summary>
        ''' Deep-copies the object by writing it to memory with BinaryFormatter and reading it back.
        ''' This is why the class must stay Serializable, and every field added to it must be
        ''' serializable too.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim a As New System.IO.MemoryStream
            Dim b As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            b.Serialize(a, Me)
            ' The stream is rewound because Serialize leaves its position at the end, where
            ' Deserialize would find nothing to read.
            a.Seek(0, System.IO.SeekOrigin.Begin)
            Return b.Deserialize(a)
        End Function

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
        ''' One flag per pull-down, matching the three selection fields.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' A selection of -1 marks it as not yet chosen; getRealMatrix matches neither case for it
        ''' until the host sets a value.
        ''' </summary>
        Public Sub New()
            Me.myPullDownSelection1 = -1
            Me.myPullDownSelection2 = -1
            Me.myPullDownSelection3 = -1
            Me.myTextBoxContents = ""
        End Sub
        ''' <summary>
        ''' Two labels, one for each of the two inputs that getRealMatrix reads, in the same order.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim a As String() = {"Outer coaxial 4x4 scattering-parameter calibration matrix (.meas)", _
                                     "Inner on-wafer 4x4 scattering-parameter calibration matrix (.meas)"}
                Return a
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".s4p", ".meas", ".meas_archive"}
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
        ''' The list index becomes myPullDownSelection1, so entry 0 selects the T1⁻¹·T2 estimate and
        ''' entry 1 selects the T2·T1⁻¹ one.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim a As String() = {"S-Parameters of left probe", _
                                     "S-Parameters of right probe"}
                Return a
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The array must have at least three elements, since indexes 0 to 2 are read without a
        ''' length check.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                Me.myPullDownSelection1 = value(0)
                Me.myPullDownSelection2 = value(1)
                Me.myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim a As String() = {"This post processor finds the scattering parameters of a probe from two calibrations. The first outer calibration is performed in coax or rectangular waveguide. The probes are then added, and the second calibration is performed on the wafer.", _
                                     Nothing, _
                                     "The default frequency list is determined from the first input to the post processor.", _
                                     Nothing, _
                                     "The approach follows an approach developed by Morgan Reyes. The module was authored by Jordan Hale."}
                Return a
            End Get
        End Property

        ''' <summary>
        ''' Matches the nine-column ".s2p" matrix that getRealMatrix builds.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "PELSALIO on-wafer adapter removal"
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
    ''' <summary>
    ''' A single-input variant. It takes the 2x2 values directly from one 4x4 calibration matrix,
    ''' with no cascade arithmetic, then makes them reciprocal and, when chosen, applies the
    ''' phase-continuity correction.
    ''' </summary>
    <Serializable()> Public Class Post_AdapterRemoval_BP
        Implements ICloneable

        Private myPullDownSelection1 As Integer
        Private myPullDownSelection2 As Integer
        Private myPullDownSelection3 As Integer
        Private myTextBoxContents As String

        ''' <summary>
        ''' Reads only the first input; all other steps work on that one matrix.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
                                      ByVal MultipleModelInput() As Object) As Object()
            Dim Matrix1 As RealMatrix = MechValues(0).getSParams(MechanismList1)

            ' Here a wrong column count sets both the error message and the fatal flag, and
            ' returns the input unchanged.
            If Matrix1.NCols <> 32 + 1 Then
                MechanismList1.ErrorReport = "The input was not a 4x4 scattering-parameter matrix"
                MechanismList1.FatalError = True
                Return ToArray(Matrix1)
            End If

            ' The output uses the same frequency-plus-four-complex-entries layout as the two-input
            ' classes.
            Dim Results As New RealMatrix(Matrix1.NRows, 9, ".s2p")
            Dim CS1 As New ComplexMatrix(2, 2)
            Dim CS1adjust As New ComplexMatrix(2, 2)

            ' Output frequencies are copied from the input's first column.
            Results.Vector(1) = Matrix1.Vector(1)
            Dim S1, S2 As Complex_Number_Class.Complex : S1 = New Complex(1.0, 0.0) : S2 = New Complex(1.0, 0.0)
            For iFreq As Integer = 1 To Matrix1.NRows

                ' Uses the same column pairs as the first block of the two-input classes.
                CS1.Element(1, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 2), Matrix1.Element(iFreq, 3))
                CS1.Element(2, 1) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 19 - 1), Matrix1.Element(iFreq, 20 - 1))
                CS1.Element(1, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 7 - 1), Matrix1.Element(iFreq, 8 - 1))
                CS1.Element(2, 2) = Complex_Number_Class.modComplexFunctions.toComplex(Matrix1.Element(iFreq, 23 - 1), Matrix1.Element(iFreq, 24 - 1))

                ' Unlike the two-input classes, S21 and S12 are averaged before the sign test.
                ' Because both already hold the same value, a flip keeps them equal.
                CS1.Element(2, 1) = 0.5 * (CS1.Element(2, 1) + CS1.Element(1, 2))
                CS1.Element(1, 2) = CS1.Element(2, 1)

                ' Selection 0 applies the 90-degree continuity flip. Selection 1, or the -1
                ' default, keeps the phase exactly as the calibration gives it and never updates
                ' S1.
                If myPullDownSelection1 = 0 Then
                    If (CS1.Element(2, 1) / S1).Re < 0 Then
                        CS1.Element(2, 1) = -CS1.Element(2, 1)
                        CS1.Element(1, 2) = -CS1.Element(1, 2)
                    End If
                    ' S1 changes only on the correcting path, so each frequency is compared with
                    ' the last corrected transmission value.
                    S1 = CS1.Element(2, 1)
                End If
                Results.SMatrix(iFreq) = CS1
            Next

            Return ToArray(Results)

        End Function
        ''' <summary>
        ''' Same serialization round trip as the other settings class, which gives a deep copy of
        ''' every serializable field.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim a As New System.IO.MemoryStream
            Dim b As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            b.Serialize(a, Me)
            a.Seek(0, System.IO.SeekOrigin.Begin)
            Return b.Deserialize(a)
        End Function
        ''' <summary>
        ''' Every selection starts at -1, and getRealMatrix treats that the same as selection 1: no
        ''' phase correction.
        ''' </summary>
        Public Sub New()
            Me.myPullDownSelection1 = -1
            Me.myPullDownSelection2 = -1
            Me.myPullDownSelection3 = -1
            Me.myTextBoxContents = ""
        End Sub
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

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' A single label, because getRealMatrix reads only MechValues(0).
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Second-tier 4x4 scattering-parameter calibration matrix (.meas)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".s4p", ".meas", ".meas_archive"}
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
        ''' Entry 0 turns on the sign-continuity correction in getRealMatrix; entry 1 leaves the
        ''' transmission phase as measured.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim a As String() = {"Correct for phase jumps.", _
                                     "Use phase in second-tier calibration."}
                Return a
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Needs an array of at least three elements; only the first value changes the result.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                Me.myPullDownSelection1 = value(0)
                Me.myPullDownSelection2 = value(1)
                Me.myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim a As String() = {"This post processor performs a Bauer-and-Penfiled-type adapter removal. To implement the routine, first perform a first-tier calibration and add the adapter to be characterized to port 1. Then perform a second-tier calibration with a port-1 reference plane at the output of the adapter. This second-tier calibration generates the 4x4 calibration solution that is input into this routine. The two calibrations do not have to be performed in the same media.", _
                                     Nothing, _
                                     "This routine is really just a convinience, and serves to pick out the 2x2 scattering parameters of the adapter from the 4x4 scattering parameters of the second-tier calibration. The default frequency list is determined from the first input to the post processor.", _
                                     Nothing, _
                                     "Written by Jordan Hale."}
                Return a
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Bauer-and-Penfield-style adapter removal"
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
