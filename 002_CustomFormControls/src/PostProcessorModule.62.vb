Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions

Partial Public Module PostProcessorModule

#Region "Post_Merge_s2p_ErrorBoxes_into_s4p: two .s2p error boxes -> .s4p calibration"
    ''' <summary>
    ''' The inverse of Post_ConvertToErrorBox: the port-1 and port-2 error boxes, each in the
    ''' orientation that post processor gives them, become the 4x4 error-box matrix of a two-port
    ''' calibration. The leakage terms between the two boxes are zero.
    ''' </summary>
    <Serializable()> Public Class Post_Merge_s2p_ErrorBoxes_into_s4p
        Implements System.ICloneable

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy, and every field here is an Integer or a String, so
        ''' the copy carries its own selections and text, and setting them on one object later
        ''' leaves the other's values as they were.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Pull-down selections, -1 until setPullDownSelections stores them; this class offers no
        ''' pull-down lists, since all three getPullDownList getters return Nothing.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' Reads the two inputs in getNameList order: MechValues(0) is the port-1 box and
        ''' MechValues(1) the port-2 box. Both are read through getSParams with the same
        ''' MechanismList1, and the result takes its row count from the port-1 box.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()
            Dim Port1 As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Port2 As RealMatrix = MechValues(1).getSParams(MechanismList1)
            ' Sized before the shape check, so the error return still hands back a 33-column .s4p
            ' matrix: one first column plus 16 (real, imaginary) pairs for the 4x4 matrix.
            Dim s4p As New RealMatrix(Port1.NRows, 33, ".s4p")
            ' Nine columns is one first column plus four (real, imaginary) pairs of a 2x2 matrix.
            ' A one-port input (3 columns) or a 4x4 input (33 columns) on either side stops here
            ' with a fatal error and the .s4p-shaped result.
            If Port1.NCols <> 9 Or Port2.NCols <> 9 Then
                MechanismList1.ErrorReport = "The error boxes are not 2x2 scattering-parameter matrices."
                MechanismList1.FatalError = True
                Return ToArray(s4p)
            End If
            ' The merged calibration keeps the first column of the port-1 box, which matches
            ' setFrequencyList pointing at input 0.
            s4p.Vector(1) = Port1.Vector(1)
            ' Selection 2 puts the second box back into the columns Post_ConvertToErrorBox reads
            ' its port-2 box from; the 16 columns it leaves stay zero.
            S2PintoS4P(s4p, Port1, Port2, 2)
            Return ToArray(s4p)
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ''' <summary>
        ''' One flag per pull-down list, three in all, the same count that setPullDownSelections
        ''' reads.
        ''' </summary>
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' The position of each name is the MechValues index getRealMatrix reads that input from,
        ''' so reordering these names swaps the ports.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return {"Port-1 error box (.s2p)", "Port-2 error box (.s2p)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".s2p", ".meas", ".meas_archive"}
            End Get
        End Property
        ''' <summary>
        ''' Index 0 is the port-1 box, the input getDescription names as the source of the default
        ''' frequency list.
        ''' </summary>
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' The array must have at least three elements: value(0) to value(2) are stored in order,
        ''' and a shorter array raises an IndexOutOfRangeException.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor merges a port-1 and a port-2 error box (.s2p) into the 4x4 error-box matrix (.s4p) of a two-port calibration. " _
                        & "The error boxes are in the orientation that 'Convert .s4p calibration to error boxes' gives them, so the two post processors undo each other. " _
                        & "The leakage terms between the two ports are zero.", _
                        "", _
                        "The default frequency list is determined from the port-1 error box."}
            End Get
        End Property
        ''' <summary>
        ''' Fixed at .s4p, the same data type getRealMatrix gives the result matrix.
        ''' </summary>
        ReadOnly Property getResultExtension() As String
            Get
                Return ".s4p"
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Return "Merge two .s2p error boxes into a .s4p calibration"
            End Get
        End Property
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
    End Class
#End Region

#Region "Post_Merge_s4p_Calibrations: port 1 of one .s4p calibration, port 2 of another"
    ''' <summary>
    ''' Takes the port-1 error box of the first calibration and the port-2 error box of the second
    ''' and joins them into one 4x4 error-box matrix, with zero leakage between the ports.
    ''' </summary>
    <Serializable()> Public Class Post_Merge_s4p_Calibrations
        Implements System.ICloneable

        ''' <summary>
        ''' Shallow copy through MemberwiseClone; the Integer and String fields give the clone its
        ''' own selections and text.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

        ''' <summary>
        ''' MechValues(0) supplies the port-1 box and MechValues(1) the port-2 box, as in
        ''' getNameList. The result takes its row count and first column from the first calibration.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()
            Dim Cal1 As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Cal2 As RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim s4p As New RealMatrix(Cal1.NRows, 33, ".s4p")
            ' Thirty-three columns is one first column plus 16 complex pairs of a 4x4 matrix. If
            ' either input has any other count, the call ends with a fatal error and the empty
            ' .s4p-shaped result.
            If Cal1.NCols <> 33 Or Cal2.NCols <> 33 Then
                MechanismList1.ErrorReport = "The calibrations are not 4x4 scattering-parameter matrices."
                MechanismList1.FatalError = True
                Return ToArray(s4p)
            End If
            s4p.Vector(1) = Cal1.Vector(1)
            ' Four two-port holders of 9 columns each, all sized by the first calibration's row
            ' count, receive the left and right boxes of the two calibrations.
            Dim Left1 As New RealMatrix(Cal1.NRows, 9, ".s2p"), Right1 As New RealMatrix(Cal1.NRows, 9, ".s2p")
            Dim Left2 As New RealMatrix(Cal1.NRows, 9, ".s2p"), Right2 As New RealMatrix(Cal1.NRows, 9, ".s2p")
            ' Both calibrations are split with selection 0. The merge below, also with selection
            ' 0, takes Left1 from the first calibration and Right2 from the second, so Right1 and
            ' Left2 are not carried into the result.
            S4PintoS2P(Cal1, Left1, Right1, 0)
            S4PintoS2P(Cal2, Left2, Right2, 0)
            S2PintoS4P(s4p, Left1, Right2, 0)
            Return ToArray(s4p)
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' The order gives the MechValues index: index 0 supplies the port-1 box and index 1 the
        ''' port-2 box.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return {"Calibration giving the port-1 error box (.s4p)", "Calibration giving the port-2 error box (.s4p)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".s4p", ".meas", ".meas_archive"}
            End Get
        End Property
        ''' <summary>
        ''' Index 0 is the first calibration, which getDescription names as the source of the
        ''' default frequency list.
        ''' </summary>
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor merges two two-port calibrations (.s4p error-box matrices) into one: the port-1 error box comes from the first calibration and the port-2 error box from the second. " _
                        & "The leakage terms between the two ports are zero.", _
                        "", _
                        "The default frequency list is determined from the first calibration."}
            End Get
        End Property
        ReadOnly Property getResultExtension() As String
            Get
                Return ".s4p"
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Return "Merge two .s4p calibrations into a single .s4p calibration"
            End Get
        End Property
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
    End Class
#End Region

#Region "Post_RollReferencePlanes: move the reference planes along a line of known Z0 and gamma"
    ''' <summary>
    ''' Cascades a transmission line of characteristic impedance Z0, propagation constant gamma
    ''' (1/m) and the given length (m) onto each port, the line sitting in the reference impedance.
    ''' A positive length moves the reference plane away from the device, a negative one toward it.
    ''' </summary>
    <Serializable()> Public Class Post_RollReferencePlanes
        Implements System.ICloneable

        ''' <summary>
        ''' Shallow copy through MemberwiseClone. The copy also carries myExtension, so a clone made
        ''' after a run reports the same result type.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Pull-down selection 1 picks the reference impedance in getRealMatrix. Only the value 1
        ''' selects Z0, so the initial -1 behaves like index 0, 50 Ohm.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' Result type returned by getResultExtension. It is ".s2p" until getRealMatrix runs and
        ''' then the data type of the input S-parameters (also on the error path), so the extension
        ''' is right only after the computation.
        ''' </summary>
        Private myExtension As String = ".s2p"

        ''' <summary>
        ''' Inputs in getNameList order: the S-parameters, Z0, gamma, then the port-1 and port-2
        ''' lengths, read as single values through MechanismValue rather than as matrices.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()
            Dim SParams As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Z0 As RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim Gamma As RealMatrix = MechValues(2).getSParams(MechanismList1)
            Dim L1 As Double = MechValues(3).MechanismValue(MechanismList1)
            Dim L2 As Double = MechValues(4).MechanismValue(MechanismList1)
            myExtension = SParams.DataType
            ' Result has the same rows, columns and data type as the input. Only columns 2 and 3
            ' (one-port) or the S-matrix (two-port) are written below.
            Dim Result As New RealMatrix(SParams.NRows, SParams.NCols, SParams.DataType)
            Result.Fill(SParams)
            ' Three columns is one complex value per row and nine a 2x2 matrix. Z0 and gamma must
            ' each be one complex value per row, and they are read at the same row index i as the
            ' S-parameters, so they need at least as many rows on the same grid.
            If (SParams.NCols <> 3 And SParams.NCols <> 9) Or Z0.NCols <> 3 Or Gamma.NCols <> 3 Then
                MechanismList1.ErrorReport = "Roll reference planes needs one- or two-port S-parameters and a three-column Z0 and gamma."
                MechanismList1.FatalError = True
                Return ToArray(Result)
            End If
            For i As Integer = 1 To SParams.NRows
                ' Z0 and gamma for this row: column 2 is the real part and column 3 the imaginary
                ' part.
                Dim z0i As Complex = toComplex(Z0.Element(i, 2), Z0.Element(i, 3))
                Dim g As Complex = toComplex(Gamma.Element(i, 2), Gamma.Element(i, 3))
                ' Selection 1: the S-parameters are referenced to Z0 itself, so the line is matched.
                Dim Zref As Complex = If(myPullDownSelection1 = 1, z0i, toComplex(50.0, 0.0))
                ' The port-1 line of length L1. With selection 1, Zref equals Z0, so Refl in
                ' LineSParams is 0 and the line reduces to S11 = S22 = 0 and S21 = S12 =
                ' exp(-gamma L1).
                Dim G1 As ComplexMatrix = LineSParams(z0i, Zref, g, L1)
                ' One-port data take only the port-1 line; L2 enters only the two-port branch.
                If SParams.NCols = 3 Then
                    Dim Gm As Complex = toComplex(SParams.Element(i, 2), SParams.Element(i, 3))
                    ' Reflection at port 1 of the line terminated by the load Gm: S11 + S12 S21 Gm
                    ' / (1 - S22 Gm). For a matched line (S11 = S22 = 0, S21 = S12 = P) this gives
                    ' P² Gm, so the load is rotated and attenuated once on each pass through the
                    ' line.
                    Gm = G1.Element(1, 1) + G1.Element(1, 2) * G1.Element(2, 1) * Gm / (toComplex(1.0, 0.0) - G1.Element(2, 2) * Gm)
                    Result.Element(i, 2) = Gm.Re
                    Result.Element(i, 3) = Gm.Im
                Else
                    ' Two-port data: the port-1 line is cascaded in front of the device and a line
                    ' of length L2 behind it. Both line matrices are symmetric, so their
                    ' orientation in the cascade does not matter.
                    Result.SMatrix(i) = CascadeSParams(CascadeSParams(G1, SParams.SMatrix(i)), LineSParams(z0i, Zref, g, L2))
                End If
            Next
            Return ToArray(Result)
        End Function

        ''' <summary>
        ''' Line of impedance Z and propagation constant Gam, length L, between ports of impedance
        ''' Zref: S11 = S22 = G(1 - P²)/(1 - G²P²), S21 = S12 = P(1 - G²)/(1 - G²P²), with
        ''' G = (Z - Zref)/(Z + Zref) and P = exp(-Gam L).
        ''' </summary>
        Private Shared Function LineSParams(ByVal Z As Complex, ByVal Zref As Complex, ByVal Gam As Complex, ByVal L As Double) As ComplexMatrix
            ' Builds the 2x2 S-matrix of the line from the mismatch Refl and the propagation
            ' factor P. Called once per row and port from getRealMatrix.
            Dim one As Complex = toComplex(1.0, 0.0)
            ' Mismatch between the line and the port impedance; it is 0 when Z equals Zref.
            Dim Refl As Complex = (Z - Zref) / (Z + Zref)
            ' Transmission along the line. When gamma has a positive real part, a negative L makes
            ' |P| greater than 1 and so removes the loss of that length.
            Dim P As Complex = modComplexFunctions.Exp(-Gam * L)
            ' Worked cases: with L = 0, P = 1, so S11 = 0 and S21 = (1 - Refl²)/(1 - Refl²) = 1, a
            ' perfect thru whatever Z is. With Z = Zref, Refl = 0 and D = 1, so S11 = 0 and S21 =
            ' P.
            Dim D As Complex = one - Refl * Refl * P * P
            Dim S As New ComplexMatrix(2, 2)
            S.Element(1, 1) = Refl * (one - P * P) / D
            ' The line is symmetric and reciprocal, so S22 copies S11 and S12 copies S21.
            S.Element(2, 2) = S.Element(1, 1)
            S.Element(2, 1) = P * (one - Refl * Refl) / D
            S.Element(1, 2) = S.Element(2, 1)
            Return S
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ReadOnly Property getNameList() As String()
            Get
                Return {"S-parameters (.s1p, .s2p)", "Characteristic impedance Z0 (.complex, Ohm)", "Propagation constant gamma (.complex, 1/m)", _
                        "Length added at port 1 (.parameter, m)", "Length added at port 2 (.parameter, m)"}
            End Get
        End Property
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".s1p", ".s2p", ".complex", ".parameter", ".meas", ".meas_archive", ".model", ".model_archive"}
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ''' <summary>
        ''' Index 0 is 50 Ohm and index 1 is Z0, the values getRealMatrix compares
        ''' myPullDownSelection1 against.
        ''' </summary>
        ReadOnly Property getPullDownList1() As String()
            Get
                Return {"S-parameters referenced to 50 Ohm", "S-parameters referenced to Z0"}
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor rolls the reference planes of one- or two-port S-parameters along a transmission line with known characteristic impedance Z0 and propagation constant gamma. " _
                        & "A line of the given length is cascaded onto each port: a positive length moves the reference plane away from the device, a negative length moves it toward the device.", _
                        "", _
                        "Gamma is in 1/m and the lengths are in m. The default frequency list is determined from the S-parameters."}
            End Get
        End Property
        ''' <summary>
        ''' Reflects the last getRealMatrix call; before any call it is ".s2p".
        ''' </summary>
        ReadOnly Property getResultExtension() As String
            Get
                Return myExtension
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Return "Roll reference planes using known Z0 and Gamma"
            End Get
        End Property
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
    End Class
#End Region

#Region "Post_FormDifferences: difference of two results"
    ''' <summary>
    ''' The difference of two results of the same kind, or their relative difference. Run through
    ''' the framework, the uncertainty of the difference tells whether the two results agree.
    ''' </summary>
    <Serializable()> Public Class Post_FormDifferences
        Implements System.ICloneable

        ''' <summary>
        ''' Shallow copy through MemberwiseClone, including the myExtension set by the last run.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        ''' <summary>
        ''' Empty until getRealMatrix sets it to the first result's data type, so getResultExtension
        ''' returns "" before the first computation.
        ''' </summary>
        Private myExtension As String = ""

        ''' <summary>
        ''' Computes first minus second with MechValues(0) and MechValues(1), in getNameList order.
        ''' With pull-down selection 1 each value is then divided by the second result to give the
        ''' relative difference.
        ''' </summary>
        Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()
            Dim First As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Second As RealMatrix = MechValues(1).getSParams(MechanismList1)
            ' Set before the size check, so even a failed call reports the first result's
            ' extension.
            myExtension = First.DataType
            ' Rows and columns must both match. On a mismatch the first result is returned
            ' unchanged, with a fatal error.
            If First.NCols <> Second.NCols Or First.NRows <> Second.NRows Then
                MechanismList1.ErrorReport = "The two results do not have the same number of rows and columns."
                MechanismList1.FatalError = True
                Return ToArray(First)
            End If
            ' After the matrix subtraction, the data type and first column are copied from the
            ' first result, so they are those of the input and not whatever the subtraction leaves
            ' there.
            Dim Result As RealMatrix = First - Second
            Result.DataType = First.DataType
            Result.Vector(1) = First.Vector(1)
            ' Selection 0 and the unset -1 both keep the plain difference.
            If myPullDownSelection1 = 1 Then
                ' Relative difference: columns in (real, imaginary) pairs are divided as complex
                ' numbers, other columns one by one.
                Dim Pairs As Boolean = (First.NCols Mod 2 = 1)
                ' An odd column count means a first column followed by (real, imaginary) pairs: 9
                ' columns give pairs at c = 2, 4, 6, 8. An even count such as 4 is divided column
                ' by column at c = 2, 3, 4. Column 1 is never divided.
                For i As Integer = 1 To First.NRows
                    Dim c As Integer = 2
                    While c <= First.NCols
                        If Pairs Then
                            ' Complex ratio of the difference to the second result at the same
                            ' pair, written back as real and imaginary parts. c then moves 2 ahead
                            ' to the next pair.
                            Dim q As Complex = toComplex(Result.Element(i, c), Result.Element(i, c + 1)) / toComplex(Second.Element(i, c), Second.Element(i, c + 1))
                            Result.Element(i, c) = q.Re
                            Result.Element(i, c + 1) = q.Im
                            c += 2
                        Else
                            ' Real ratio for a single column, after which c moves to the next
                            ' column.
                            Result.Element(i, c) = Result.Element(i, c) / Second.Element(i, c)
                            c += 1
                        End If
                    End While
                Next
            End If
            Return ToArray(Result)
        End Function

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ReadOnly Property getNameList() As String()
            Get
                Return {"First result", "Second result"}
            End Get
        End Property
        ''' <summary>
        ''' Twelve fixed extensions plus .s1p to .s4p and .w1p to .w4p from the loop, 20 in all.
        ''' </summary>
        ReadOnly Property SetFileExtensions() As String()
            Get
                Dim Extensions As New List(Of String) From {".meas", ".meas_archive", ".model", ".model_archive", ".cascade", ".cascade_archive", _
                                                            ".complex", ".power", ".voltage", ".current", ".waveform", ".variables"}
                For n As Integer = 1 To 4
                    Extensions.Add(".s" & n.ToString & "p")
                    Extensions.Add(".w" & n.ToString & "p")
                Next
                Return Extensions.ToArray
            End Get
        End Property
        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property
        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        ReadOnly Property getPullDownList1() As String()
            Get
                ' Index 0 gives the plain difference and index 1 the relative one; getRealMatrix
                ' tests only for 1.
                Return {"Difference (first minus second)", "Relative difference ((first minus second) / second)"}
            End Get
        End Property
        ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property
        ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor forms the difference of two results of the same type, or their relative difference, to compare them. " _
                        & "The uncertainties of both results are carried into the difference, so a difference within its uncertainty means the results agree.", _
                        "", _
                        "In the relative difference, (real, imaginary) column pairs are divided as complex numbers. The default frequency list is determined from the first result."}
            End Get
        End Property
        ''' <summary>
        ''' The first result's data type from the last getRealMatrix call, or "" before any call.
        ''' </summary>
        ReadOnly Property getResultExtension() As String
            Get
                Return myExtension
            End Get
        End Property
        ReadOnly Property getTitle() As String
            Get
                Return "Form differences and compare results"
            End Get
        End Property
        ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing
            End Get
        End Property
    End Class
#End Region

End Module
