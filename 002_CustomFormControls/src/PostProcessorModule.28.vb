' Each class here is a post processor that describes itself to its host through fixed read-only
' properties (title, input names, accepted file extensions, pull-down lists and description lines)
' and does its numeric work in getRealMatrix. User choices arrive through setPullDownSelections
' and setTextBoxContents and are kept in private fields, so they must be set before getRealMatrix
' runs. getRealMatrix reads its inputs with getSParams or MechanismValue and reports problems
' through MechanismList1.ErrorReport and FatalError. It returns a RealMatrix flattened with
' ToArray. Clone copies a processor either member by member or through a binary serialize and
' deserialize round trip.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports Agilent.SA.Vsa
Imports alglib.fasttransforms

Partial Public Module PostProcessorModule

    Partial Class Post_TranslateNISTpower : Implements ICloneable

        Public ReadOnly Property getTitle() As String
            Get
                Dim description As String
                description = "Translate conventional PELSALIO power data to the Uncertainty Framework"
                Return description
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
        ''' Performs no calculation: it only flags the call as a fatal error and hands back the
        ''' first input's data untouched.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
                                      ByVal MultipleModelInput() As Object) As Object()
            'Error function that is supposed to cause vsaCA to throw an error when used inadvertently

            Dim SParameterData1 As New Complex_Number_Class.RealMatrix
            ' The first input is still read so that the returned array has the same shape as the
            ' input data, even though FatalError is always set to True on the next lines.
            SParameterData1 = MechValues(0).getSParams(MechanismList1)
            MechanismList1.ErrorReport = "Obsolete function! No action taken."
            MechanismList1.FatalError = True
            Return SParameterData1.ToArray
        End Function

    End Class

    ''' <summary>
    ''' Refines the magnitude of the S12*S21 transmission product of an adapter from the ratio of
    ''' two power readings and two one-port reflection coefficients. The phases of S12 and S21 and
    ''' the whole of S11 and S22 come unchanged from the adapter data. Because every field is an
    ''' Integer or a String, the shallow MemberwiseClone below gives each copy independent settings.
    ''' </summary>
    <Serializable()> _
     Class Post_FindS21FromPowers : Implements ICloneable

        'Must have this Clone function to support the cloning of functions for
        'outlining and use in optimization
        'don't change this function. It should work fine as is.
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' A value of -1 means no selection has been made yet; for the first list it falls through
        ''' the Select Case in getRealMatrix and keeps the 0.01 default threshold.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""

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
        ''' One flag per pull-down list, in the same order as getPullDownList1 to 3; all three are
        ''' False.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Dim result(2) As Boolean
                result(0) = False
                result(1) = False
                result(2) = False

                Return result
            End Get
        End Property

        ''' <summary>
        ''' The order of these five names matches the MechValues indices read in getRealMatrix: 0 is
        ''' the adapter two-port, 1 is Gamma G, 2 is Gamma S, 3 is Power 1 and 4 is Power 2.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim list(4) As String
                list(0) = "S-parameter adapter measurements (.s2p)"
                list(1) = "Gamma G (.s1p)"
                list(2) = "Gamma S (.s1p)"
                list(3) = "Power 1 (.w1p, .power)"
                list(4) = "Power 2 (.w1p, .power)"
                Return list
            End Get
        End Property

        ''' <summary>
        ''' This is a flat set of accepted extensions and is not matched by position to getNameList;
        ''' for example, index 1 here is .meas while input 1 is Gamma G.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim list(4) As String
                list(0) = ".s2p"
                list(1) = ".meas"
                list(2) = ".s1p"
                list(3) = ".w1p"
                list(4) = ".power"
                Return list
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                '0 specifies that all frequency conditions should be the same length
                Return 0
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' The index chosen here maps to the stopping threshold in getRealMatrix as a fraction, not
        ''' a percent: 0 gives 0.01, 1 gives 0.001, 2 gives 0.0001 and 3 gives 0.00001.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim list(3) As String
                list(0) = "1 % power convergence criteria"
                list(1) = "0.1 % power convergence criteria"
                list(2) = "0.01 % power convergence criteria"
                list(3) = "0.001 % power convergence criteria"
                Return list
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
        ''' Expects an array of at least three elements, one per pull-down list; a shorter array
        ''' throws IndexOutOfRangeException before all fields are set.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal selectionIndex As Integer())
                myPullDownSelection1 = selectionIndex(0)
                myPullDownSelection2 = selectionIndex(1)
                myPullDownSelection3 = selectionIndex(2)
            End Set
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
        ''' Only indices 0, 2 and 4 are filled; indices 1 and 3 stay Nothing.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim list(4) As String
                list(0) = "This post processor attempts to refine |S21| " & _
                    "through an adapter with power measurements. " & _
                    "The default target frequencies are set by the input frequencies."
                list(2) = "Only the magnitude is optimized."
                list(4) = "Written by LorraRex."
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Matches the 9-column .s2p matrix that getRealMatrix builds and returns.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim description As String
                description = "Refine |S21| of adapter from power measurements"
                Return description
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
        ''' All five inputs are read first and then checked by column count. Power files are turned
        ''' into square-root values, and then, for each frequency row, an estimate of the S12*S21
        ''' product is iterated until successive estimates differ by less than the selected
        ''' threshold. The converged product is then split back into S12 and S21.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
                                      ByVal MultipleModelInput() As Object) As Object()
            Dim myS2P As New Complex_Number_Class.RealMatrix
            ' The adapter data serves both as the starting estimate and as the template for
            ' frequencies and the S11 and S22 terms.
            myS2P = MechValues(0).getSParams(MechanismList1)

            ' The output has one row per adapter row and 9 columns, a frequency column plus the
            ' real and imaginary parts of four S-parameters; column 1 copies the adapter
            ' frequencies, so an early error return still carries them.
            Dim SParameterData1 As New Complex_Number_Class.RealMatrix(myS2P.NRows, 9, ".s2p")
            SParameterData1.Vector(1) = myS2P.Vector(1)

            Dim myGamma_G As New Complex_Number_Class.RealMatrix
            myGamma_G = MechValues(1).getSParams(MechanismList1)

            Dim myGamma_S As New Complex_Number_Class.RealMatrix
            myGamma_S = MechValues(2).getSParams(MechanismList1)

            Dim myP1 As New Complex_Number_Class.RealMatrix
            myP1 = MechValues(3).getSParams(MechanismList1)

            Dim myP2 As New Complex_Number_Class.RealMatrix
            myP2 = MechValues(4).getSParams(MechanismList1)

            ' The expected widths are 9 for a two-port, 3 for a one-port (frequency plus real and
            ' imaginary), and 5 or 3 for power data. The first mismatch found sets FatalError and
            ' returns the output with only its frequency column copied.
            If myS2P.NCols <> 9 Then
                MechanismList1.ErrorReport = "The first input was not " & _
                    "a 2x2 scattering-parameter matrix"
                MechanismList1.FatalError = True
                Return SParameterData1.ToArray
            ElseIf myGamma_G.NCols <> 3 Then
                MechanismList1.ErrorReport = "The second input was not " & _
                    "a .s1p file"
                MechanismList1.FatalError = True
                Return SParameterData1.ToArray
            ElseIf myGamma_S.NCols <> 3 Then
                MechanismList1.ErrorReport = "The third input was not " & _
                    "a .s1p file"
                MechanismList1.FatalError = True
                Return SParameterData1.ToArray
            ElseIf myP1.NCols <> 5 And myP1.NCols <> 3 Then
                MechanismList1.ErrorReport = "The fourth input was not " & _
                    "a .w1p or .power file"
                MechanismList1.FatalError = True
                Return SParameterData1.ToArray
            ElseIf myP2.NCols <> 5 And myP2.NCols <> 3 Then
                MechanismList1.ErrorReport = "The fifth input was not " & _
                    "a .w1p or .power file"
                MechanismList1.FatalError = True
                Return SParameterData1.ToArray
            End If

            'Convert the power to voltage
            Dim jjjj As Integer
            ' Only data whose DataType contains ".power" is converted, and only column 2, to
            ' Sqrt(value / 10); for example, 40 becomes 2. The loop runs over FrequencyList rows
            ' rather than the power file's own rows, so the file needs at least that many rows.
            ' Because setFrequencyList returns 0, all conditions are asked to be the same length.
            If InStr(myP1.DataType, ".power") > 0 Then
                With MechanismList1.FrequencyList
                    For jjjj = 1 To .NRows
                        myP1.Element(jjjj, 2) = Sqrt(myP1.Element(jjjj, 2) / 10)
                    Next jjjj
                End With
            End If
            ' Same conversion for the second power input; the later ratio P2/P1 uses these
            ' square-root values when the file type is .power.
            If InStr(myP2.DataType, ".power") > 0 Then
                With MechanismList1.FrequencyList
                    For jjjj = 1 To .NRows
                        myP2.Element(jjjj, 2) = Sqrt(myP2.Element(jjjj, 2) / 10)
                    Next jjjj
                End With
            End If

            'Read-in the pulldown selection
            Dim myThresholdStop As Double = 0.01
            ' Any selection outside 0 to 3, including the default -1, leaves the 0.01 threshold
            ' set above.
            Select Case myPullDownSelection1
                Case (0)
                    myThresholdStop = 0.01
                Case (1)
                    myThresholdStop = 0.001
                Case (2)
                    myThresholdStop = 0.0001
                Case (3)
                    myThresholdStop = 0.00001
            End Select

            'Initialize the error variables and results
            Dim S21_NEW As New Complex_Number_Class.Complex(0, 0)
            ' Despite the S21 names, these variables hold the product S12*S21, not S21 alone.
            Dim S21_OLD As New Complex_Number_Class.Complex(0, 0)
            Dim S21_iteration As New Complex_Number_Class.Complex(0, 0)
            Dim mySmatrix As Complex_Number_Class.ComplexMatrix
            mySmatrix = New Complex_Number_Class.ComplexMatrix(2, 2)
            Dim Gamma_S As New Complex_Number_Class.Complex(0, 0)
            Dim Gamma_G As New Complex_Number_Class.Complex(0, 0)
            ' The complex constant 1, used in every (1 - x) term of the update formula.
            Dim CounterComplex1 As Complex_Number_Class.Complex
            CounterComplex1 = New Complex_Number_Class.Complex(1, 0)

            'Perform the iteration
            Dim ii As Integer
            ' Row ii of every input is taken to be the same frequency; no frequency matching is
            ' done between the five files.
            For ii = 1 To MechanismList1.FrequencyList.NRows
                mySmatrix = myS2P.SMatrix(ii)
                ' Seeds the iteration with the adapter's own S12*S21 product.
                S21_OLD = mySmatrix.Element(1, 2) * mySmatrix.Element(2, 1)
                S21_iteration = S21_OLD

                ' Runs at most 101 passes, with iter going from 0 to 100.
                For iter = 0 To 100
                    Gamma_S = Complex_Number_Class.toComplex(myGamma_S.Element(ii, 2), myGamma_S.Element(ii, 3))
                    Gamma_G = Complex_Number_Class.toComplex(myGamma_G.Element(ii, 2), myGamma_G.Element(ii, 3))
                    ' This is the standard input reflection coefficient at port 1 when port 2 is
                    ' terminated by Gamma_S, S11 + S12S21*Gamma_S/(1 - S22*Gamma_S), evaluated
                    ' with the current product estimate.
                    S21_NEW = mySmatrix.Element(1, 1) + (Gamma_S * S21_OLD) / (CounterComplex1 _
                                                    - mySmatrix.Element(2, 2) * Gamma_S)
                    ' The new product magnitude is |P2/P1 * |1 - Gamma_S*S22|^2 * |1 -
                    ' Gamma_G*Gin|^2 / |1 - Gamma_G*Gamma_S|^2|, where Gin is the reflection from
                    ' the previous line. Its phase is the unit phasor of the original S12*S21. For
                    ' example, with both gammas zero, the pass gives P2/P1 at the original phase:
                    ' for a ratio of 0.5 and an original 0.8 at 30 degrees, the result is 0.5 at
                    ' 30 degrees, and the second pass repeats it and stops.
                    S21_iteration = Abs(myP2.Element(ii, 2) / myP1.Element(ii, 2) * _
                     Complex_Number_Class.modComplexFunctions.Abs((CounterComplex1 - Gamma_S * mySmatrix.Element(2, 2)) ^ 2) * _
                     Complex_Number_Class.modComplexFunctions.Abs((CounterComplex1 - Gamma_G * S21_NEW) ^ 2) / _
                     Complex_Number_Class.modComplexFunctions.Abs((CounterComplex1 - Gamma_G * Gamma_S) ^ 2)) * _
                     mySmatrix.Element(1, 2) * mySmatrix.Element(2, 1) / _
                     Complex_Number_Class.modComplexFunctions.Abs(mySmatrix.Element(1, 2) * mySmatrix.Element(2, 1))

                    ' Convergence is the magnitude of the complex change between passes compared
                    ' directly with the threshold.
                    If Complex_Number_Class.modComplexFunctions.Abs(S21_iteration - S21_OLD) < myThresholdStop Then
                        Exit For
                    ElseIf iter = 100 Then
                        MechanismList1.ErrorReport = "Warning: Did not converge after 100 iterations"
                        Exit For
                    End If
                    ' Reached only when neither exit was taken, so the next pass works from this
                    ' estimate.
                    S21_OLD = S21_iteration
                Next iter

                ' The product is split evenly: each of S12 and S21 gets magnitude Sqrt(|product|)
                ' and keeps its own phase, so a product magnitude of 0.25 gives 0.5 for each.
                mySmatrix.Element(1, 2) = Sqrt(Complex_Number_Class.modComplexFunctions.Abs(S21_iteration)) * mySmatrix.Element(1, 2) _
                 / Complex_Number_Class.modComplexFunctions.Abs(mySmatrix.Element(1, 2))
                mySmatrix.Element(2, 1) = Sqrt(Complex_Number_Class.modComplexFunctions.Abs(S21_iteration)) * mySmatrix.Element(2, 1) _
                 / Complex_Number_Class.modComplexFunctions.Abs(mySmatrix.Element(2, 1))
                ' The stored matrix still holds the adapter's S11 and S22 unchanged, since only
                ' the off-diagonal elements were replaced.
                SParameterData1.SMatrix(ii) = mySmatrix
            Next ii
            Return SParameterData1.ToArray
        End Function

    End Class

    ''' <summary>
    ''' Transforms corrected two-port rectangular-waveguide S-parameters to a chosen reference
    ''' impedance. It uses the waveguide width and height together with the two pull-down choices,
    ''' and does the work per frequency in ModelModule.CalculateRWGImpedanceTransform. All fields
    ''' are value types or strings, so MemberwiseClone gives independent copies.
    ''' </summary>
    <Serializable()> Class Post_RWBImpedanceNormalization : Implements ICloneable

        'Must have this Clone function to support the cloning of functions for
        'outlining and use in optimization
        'don't change this function. It should work fine as is.
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Selection 1 chooses which ports to transform and selection 2 the reference impedance;
        ''' both are passed straight to the transform as stored, including the default -1 if nothing
        ''' was selected.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                'A value of -2 indicates that all frequencies that contain real-valued data between
                'the min and max frequency defined by all the measurement conditions
                'should be used for the frequencies used in this post processor
                Return -2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' This non-empty text pairs with getRealMatrix reading the data to transform from
        ''' MultipleModelInput(0), while MechValues carry only the two dimensions.
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Corrected measurements to be impedance transformed"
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
                Dim result(2) As Boolean
                result(0) = False
                result(1) = False
                result(2) = False

                Return result
            End Get
        End Property

        ''' <summary>
        ''' These two inputs are read in getRealMatrix as scalar values through MechanismValue, in
        ''' this order.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim list(1) As String
                list(0) = "Waveguide width a"
                list(1) = "Waveguide height b"
                Return list
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim list(6) As String
                list(0) = ".meas"
                list(1) = ".s2p"
                list(2) = ".parameter"
                list(3) = ".s6p"
                list(4) = ".sumofparameters"
                list(5) = ".meas_archive"
                list(6) = ".sumofparameters_archive"
                Return list
            End Get
        End Property

        ''' <summary>
        ''' The selected index is passed unchanged as the port-mode argument of the impedance
        ''' transform.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim list(2) As String
                list(0) = "Transform impedance of entire two-port"
                list(1) = "Apply impedance transform to port 1 only"
                list(2) = "Apply impedance transform to port 2 only"
                Return list
            End Get
        End Property

        ''' <summary>
        ''' The selected index is passed unchanged as the reference-impedance argument of the
        ''' impedance transform.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim list(2) As String
                list(0) = "50 ohm reference impedance"
                list(1) = "Free-space reference impedance"
                list(2) = "Twice free-space reference impedance"
                Return list
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal selectionIndex As Integer())
                myPullDownSelection1 = selectionIndex(0)
                myPullDownSelection2 = selectionIndex(1)
                myPullDownSelection3 = selectionIndex(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim list(4) As String
                list(0) = "This post processor transforms the impedance of two-port scattering paraemters" & _
                 " from the characteristic impedance of RWG to 50 ohms."
                list(2) = "You can apply the transformation to the entire two port, or to just one of the ports."
                list(4) = "Written by LorraRex."
                Return list
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim description As String
                description = "Impedance-normalize corrected RWG measurements"
                Return description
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
        ''' Reads the two dimensions and the corrected two-port data, checks that the data is a 2x2
        ''' matrix, and then rebuilds an .s2p matrix on the processor's frequency list by
        ''' transforming each row's S-matrix.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
                                      ByVal MultipleModelInput() As Object) As Object()

            Dim a_in_m As Double = MechValues(0).MechanismValue(MechanismList1)
            Dim b_in_m As Double = MechValues(1).MechanismValue(MechanismList1)

            Dim SParameterData1 As New Complex_Number_Class.RealMatrix
            SParameterData1 = MultipleModelInput(0).getSParams(MechanismList1)

            ' On a width other than 9, only ErrorReport is set, with no FatalError, and the input
            ' data is returned unchanged.
            If SParameterData1.NCols <> 9 Then
                'Error!
                MechanismList1.ErrorReport = "The corrected data was not a 2x2 scattering-parameter matrix"
                Return SParameterData1.ToArray
            End If

            ' The output is sized by FrequencyList, not by the input's row count, so input row ii
            ' is taken to lie at frequency ii.
            Dim SParameterData2 As New Complex_Number_Class.RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            SParameterData2.Vector(1) = MechanismList1.FrequencyList

            For ii = 1 To SParameterData2.NRows
                ' The frequency comes from column 1 just filled from FrequencyList; the remaining
                ' literal arguments are passed exactly as shown.
                SParameterData2.SMatrix(ii) = ModelModule.CalculateRWGImpedanceTransform(SParameterData2.Element(ii, 1) _
                                            , a_in_m, b_in_m, SParameterData1.SMatrix(ii), myPullDownSelection1 _
                                            , 0.0#, 0.0#, myPullDownSelection2, -1.0#, -1.0#)

            Next ii

            Return SParameterData2.ToArray
        End Function

    End Class

    <Serializable()> _
 Partial Class Post_RWBImpedanceNormalization_withEpsEff : Implements ICloneable

        'Must have this Clone function to support the cloning of functions for
        'outlining and use in optimization
        'don't change this function. It should work fine as is.
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Makes a deep copy by binary-serializing this object into memory and deserializing
            ' it, so every field must be serializable, which is why the class carries the
            ' Serializable attribute.
            Dim stream As New MemoryStream()
            Dim formatter = New System.Runtime.Serialization.Formatters.Binary. _
                BinaryFormatter()
            formatter.Serialize(stream, Me)
            ' Rewinds the stream before reading back; without this, Deserialize would start at the
            ' end of the written data and fail.
            stream.Seek(0, SeekOrigin.Begin)
            Return formatter.Deserialize(stream)
        End Function

        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""

        Dim a_nominal As Double = 0.0#
        Dim b_nominal As Double = 0.0#

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                'A value of -2 indicates that all frequencies that contain real-valued data between
                'the min and max frequency defined by all the measurement conditions
                'should be used for the frequencies used in this post processor
                Return -2
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Corrected measurements to be impedance transformed"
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
                Dim result(2) As Boolean
                result(0) = False
                result(1) = False
                result(2) = False

                Return result
            End Get
        End Property

        ''' <summary>
        ''' Adds a third input, the measured effective dielectric constant, after the same two
        ''' dimensions used by Post_RWBImpedanceNormalization.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim list(2) As String
                list(0) = "Waveguide width a"
                list(1) = "Waveguide height b"
                list(2) = "Measured effective dielectric constant (.meas or .complex)"
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Same extension set as Post_RWBImpedanceNormalization, with .complex added for the
        ''' effective dielectric constant input.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim list(7) As String
                list(0) = ".meas"
                list(1) = ".s2p"
                list(2) = ".parameter"
                list(3) = ".s6p"
                list(4) = ".sumofparameters"
                list(5) = ".complex"
                list(6) = ".meas_archive"
                list(7) = ".sumofparameters_archive"
                Return list
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim list(2) As String
                list(0) = "Transform impedance of entire two-port"
                list(1) = "Apply impedance transform to port 1 only"
                list(2) = "Apply impedance transform to port 2 only"
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Extends the three reference-impedance choices of Post_RWBImpedanceNormalization with a
        ''' fourth at index 3.
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim list(3) As String
                list(0) = "50 ohm reference impedance"
                list(1) = "Free-space reference impedance"
                list(2) = "Twice free-space reference impedance"
                list(3) = "Impedance of lossless RWG of same nominal dimensions"
                Return list
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal selectionIndex As Integer())
                myPullDownSelection1 = selectionIndex(0)
                myPullDownSelection2 = selectionIndex(1)
                myPullDownSelection3 = selectionIndex(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Dim list(4) As String
                list(0) = "This post processor transforms the impedance of two-port scattering paraemters" & _
                 " from the characteristic impedance of RWG to a choice of reference impedances. The post processor uses the measured effective dielectric constant to account for metal losses."
                list(2) = "You can apply the transformation to the entire two port, or to just one of the ports."
                list(4) = "Written by LorraRex."
                Return list
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim description As String
                description = "Impedance-normalize corrected RWG measurements using Eps Eff"
                Return description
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
