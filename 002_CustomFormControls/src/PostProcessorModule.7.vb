#Region "Imports"

Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.Interfaces
Imports Num = Alglib

Imports Complex_Number_Class
#End Region

Partial Public Module PostProcessorModule


    Partial Public Class Post_AddUncertainties
        Implements System.ICloneable

        ''' <summary>
        ''' This recorrects one measurement with a second calibration. MechValues(0) supplies the
        ''' calibration and MultipleModelInput(0) the corrected measurement, both read at the
        ''' frequencies of MechanismList1. On a port mismatch FatalError is set and the measurement
        ''' is returned as read.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim CalibrationData As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Measurement As RealMatrix = MultipleModelInput(0).getSParams(MechanismList1)

            Dim MeasColumns As Integer = CalibrationData.NCols, MeasDataType As String = CalibrationData.DataType
            Dim MeasExtColumns As Integer = Measurement.NCols

            myMeasExt = Measurement.DataType

            ' The calibration's NPorts is twice the measurement's port count, so 2, 4, 6 and 8
            ' pair with 1-, 2-, 3- and 4-port corrected data. Any other calibration size is
            ' rejected before any data is copied.
            Select Case CalibrationData.NPorts
                Case 2
                    If Measurement.NPorts <> 1 Then
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "The corrected data was not a 1-port scattering-parameter or wave matrix"
                        Return ToArray(Measurement)
                    End If
                Case 4
                    If Measurement.NPorts <> 2 Then
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "The corrected data was not a 2-port scattering-parameter or wave matrix"
                        Return ToArray(Measurement)
                    End If
                Case 6
                    If Measurement.NPorts <> 3 Then
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "The corrected data was not a 3-port scattering-parameter or wave matrix"
                        Return ToArray(Measurement)
                    End If
                Case 8
                    If Measurement.NPorts <> 4 Then
                        MechanismList1.FatalError = True
                        MechanismList1.ErrorReport = "The corrected data was not a 4-port scattering-parameter or wave matrix"
                        Return ToArray(Measurement)
                    End If
                Case Else
                    MechanismList1.FatalError = True
                    MechanismList1.ErrorReport = "Only 1, 2, 3, or 4 port calibrations allowed."
                    Return ToArray(Measurement)
            End Select

            ' Only the row count is taken from the first column. The column count and data type
            ' come from the full calibration, so the copy has the calibration's shape.
            Dim SimpleCal As RealMatrix = CalibrationData.Vector(1)
            Dim CalDataWithNoise As New RealMatrix(SimpleCal.NRows, MeasColumns, MeasDataType)
            CalDataWithNoise.Fill(CalibrationData)


            ' When the first cell of row 1 is zero, every other cell of that row is cleared. Then
            ' only the positions listed for the port count are set to 1, and column 1 itself stays
            ' zero. The count of unit entries equals NPorts, e.g. 2 for NPorts 2 and 8 for NPorts
            ' 8.
            If (CalDataWithNoise(1, 1) = 0) Then
                For i As Integer = 2 To CalDataWithNoise.NCols
                    CalDataWithNoise(1, i) = 0
                Next
                Select Case CalibrationData.NPorts
                    Case 2
                        CalDataWithNoise(1, 4) = 1 ':for 2-Port, 4-Column Calibrations, the cal data looks like: 0 0 1 0 1 0 0 0
                        CalDataWithNoise(1, 6) = 1
                    Case 4
                        CalDataWithNoise(1, 6) = 1
                        CalDataWithNoise(1, 18) = 1
                        CalDataWithNoise(1, 16) = 1
                        CalDataWithNoise(1, 28) = 1
                    Case 6
                        CalDataWithNoise(1, 8) = 1
                        CalDataWithNoise(1, 22) = 1
                        CalDataWithNoise(1, 36) = 1
                        CalDataWithNoise(1, 38) = 1
                        CalDataWithNoise(1, 52) = 1
                        CalDataWithNoise(1, 66) = 1
                    Case 8
                        CalDataWithNoise(1, 10) = 1
                        CalDataWithNoise(1, 28) = 1
                        CalDataWithNoise(1, 46) = 1
                        CalDataWithNoise(1, 64) = 1
                        CalDataWithNoise(1, 66) = 1
                        CalDataWithNoise(1, 84) = 1
                        CalDataWithNoise(1, 102) = 1
                        CalDataWithNoise(1, 120) = 1
                End Select
            End If


            ' The reference calibration is captured only on an initializing call, and later calls
            ' keep that stored copy. MechanismList1 therefore carries the first calibration seen,
            ' while MechanismList2 carries the current one.
            If MechanismList1.InitializeFlag Then myUnpreturbedCalibration.Fill(CalDataWithNoise)
            MechanismList1.PreSolution = myUnpreturbedCalibration
            ' This second list shares the frequency list of MechanismList1. It holds the current
            ' calibration as PreSolution, so the two corrections can be applied separately.
            Dim MechanismList2 As New MechanismList(MechanismList1.FrequencyList, 6.95, -0.01, False, "", 0, False, 0, False, 0, 0, 0, 5, 0.001)
            MechanismList2.PreSolution = CalDataWithNoise

            Dim SimpleMeas As RealMatrix = Measurement.Vector(1)
            Dim MeasWithNoise As New RealMatrix(SimpleMeas.NRows, MeasExtColumns, myMeasExt)
            MeasWithNoise.Fill(Measurement)

            ' Selection 2 picks the steps, and they run in the order written. 0 and -1 uncalibrate
            ' with MechanismList1, then calibrate with MechanismList2. 1 and 2 use only
            ' MechanismList2. 3 calibrates with MechanismList1, then uncalibrates with
            ' MechanismList2. Any other value leaves the measurement as filled. The second
            ' argument is True only when selection 1 is 0.
            Select Case myPullDownSelection2
                Case 0, -1
                    MeasWithNoise.UnCalibrate(MechanismList1, 0 = myPullDownSelection1)
                    MeasWithNoise.Calibrate(MechanismList2, 0 = myPullDownSelection1)
                Case 1
                    MeasWithNoise.Calibrate(MechanismList2, 0 = myPullDownSelection1)
                Case 2
                    MeasWithNoise.UnCalibrate(MechanismList2, 0 = myPullDownSelection1)
                Case 3
                    MeasWithNoise.Calibrate(MechanismList1, 0 = myPullDownSelection1)
                    MeasWithNoise.UnCalibrate(MechanismList2, 0 = myPullDownSelection1)
            End Select

            ' InStr returns 0 when ".w" is absent, so only wave-type data reaches selection 3. All
            ' other data keeps its type.
            If InStr(MeasWithNoise.DataType, ".w") > 0 Then
                Select Case myPullDownSelection3
                    Case 0, -1
                    Case 1
                        NormalizeFundamental(MeasWithNoise, "")
                    Case 2
                        ' The conversion changes the data type, so myMeasExt is refreshed to keep
                        ' the stored extension matching the returned matrix.
                        MeasWithNoise = MeasWithNoise.WnP_to_SnP
                        myMeasExt = MeasWithNoise.DataType
                End Select
            End If

            Return ToArray(MeasWithNoise)

        End Function

    End Class

    ''' <summary>
    ''' This class derives R, L, G, C and the propagation constant from effective dielectric
    ''' constant and characteristic impedance. Serializable is needed because Clone round-trips the
    ''' object through BinaryFormatter.
    ''' </summary>
    <Serializable()>
    Public Class Post_RLGC
        Implements System.ICloneable

        Private myPullDownSelection1 As Integer = -1, myPullDownSelection2 As Integer = -1, myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""


        ''' <summary>
        ''' This makes a deep copy by binary serialization, so every field must be serializable. The
        ''' stream is rewound before reading because Serialize leaves the position at the end.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New System.IO.MemoryStream()
            Dim f As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, System.IO.SeekOrigin.Begin)
            Return f.Deserialize(s)
        End Function

        ''' <summary>
        ''' Return false since multiple measurement description does not depend on the particular measurement
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False 'return true if instance of this class handles all multiple measurements at once using a RealEnsembleVector 
            End Get
        End Property
        ''' <summary>
        ''' Return the index of the measurement ensemble holding the frequency list
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0 '0 if no frequency list
            End Get
        End Property
        ''' <summary>
        ''' Return the index of the measurement ensemble holding the time list if time-domain data
        ''' </summary>
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1 '-1 if no time list
            End Get
        End Property

        ''' <summary>
        ''' Return a string describing how the post-processor uses the input mechanism values
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Return a description of how the text contents is used to define the constants defined as textbox contents.  Return "" if none.  A vector of RealEnsembles will be the constants.
        ''' </summary>
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Set the textbox contents after the user enters them
        ''' </summary>
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ''' <summary>
        ''' Return an array of booleans to reset the simulation measurements if the inst state is changed after the pull down selection is set
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                'reset only has an effect if SetFileExtensions includes a file extension with a pullDownList with a non-zero length
                'if reset on pull down select is false, then the pull down selection will be a constant whether or not the instrument state is changed after the pull down selection is set
                'if reset on pulldown select is True, then the instrument state is dynamic the pulldown list will reset to zero when the instrument state is changed
                'see Agilent Function Reference Help for information on the definition of dynamic constant
                Return {False, False, False}
            End Get
        End Property


        ''' <summary>
        ''' Return an array of strings describing the name of each column in the output measurement
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Effective Dielectric Constant (.complex)", _
                        "Characteristic Impedance (ohms, .complex)"}
            End Get
        End Property


        ''' <summary>
        ''' Return extensions of the files that we want to appear in the pull down list
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".complex", ".meas", ".meas_archive"}
            End Get
        End Property


        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Set selections in each of the pulldown lists if exists
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' The array must hold at least three elements. With a shorter one, the earlier
                ' selections are already set when the indexing throws.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set

        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the per-unit-length parameters R, L, G, C from the characteristic impedance of a transmission line from the effective dielectric constant and the capactitance per unit length of the line. ", vbCrLf, "The units are Frequency (GHz), R (ohms/m), L (H/m), G (S/m), C (F/m).", vbCrLf, "We recently added the relative phase constant and loss (dB/cm).", vbCrLf, "Written by Alex Example."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Calcuate R, L, G, C from Z0 and effective dielectric constant"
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
        ''' Use to generate a name for the result in case you do not want to return the name of the simulation
        ''' </summary>
        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Each name pairs with the output at the same index in the returned array.
                Return {"\RLGC", "\PropagationConst"}
            End Get
        End Property

        ''' <summary>
        ''' translate data in post processor.
        ''' </summary>
        ''' <param name="MechValues">mechanism values</param>
        ''' <param name="MechanismList1">mechanism list 1</param>
        ''' <param name="MultipleModelInput">output from calibratemeasurement if ModelAllMultipleMeasurementsAtOnce is True, Other wise MultipleModelInput() will contain one instrment state</param>
        ''' <returns>an array of models.  If numbers of tpyes of models are different, then subsequent measurements will appear in the extra data page in the post processor application if the instUseExtraResultDataPages is True</returns>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            ' MechValues is read in getNameList order: effective dielectric constant first,
            ' characteristic impedance second.
            Dim EpsilonEff As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Z0 As RealMatrix = MechValues(1).getSParams(MechanismList1)

            ' Each input needs three columns. Column 1 is copied to the output as is, and columns
            ' 2 and 3 are read as real and imaginary parts.
            If EpsilonEff.NCols <> 3 Then
                MechanismList1.ErrorReport = "The effective dielectric contant file did not have three columns"
                MechanismList1.FatalError = True
                Return ToArray(EpsilonEff)
            End If

            If Z0.NCols <> 3 Then
                MechanismList1.ErrorReport = "The characteristic impedance file did not have three columns"
                MechanismList1.FatalError = True
                ' Both checks return the dielectric-constant data with FatalError set. Callers
                ' must test FatalError rather than the shape of what is returned.
                Return ToArray(EpsilonEff)
            End If

            Dim Output(1) As Object

            ' Five columns: column 1 from the input, then R (ohms/m), L (H/m), G (S/m) and C
            ' (F/m).
            Dim RLGC As New RealMatrix(EpsilonEff.NRows, 5, ".complex")
            RLGC.Vector(1) = EpsilonEff.Vector(1)

            ' Three columns: column 1 from the input, then relative phase constant and loss in
            ' dB/cm.
            Dim PropagationConst As New RealMatrix(EpsilonEff.NRows, 3, ".complex")
            PropagationConst.Vector(1) = EpsilonEff.Vector(1)
            Output(0) = RLGC
            Output(1) = PropagationConst

            ' Z0 rows and MechanismList1.FrequencyList are read at the same index k as EpsilonEff,
            ' so all three must share row count and row order.
            For k As Integer = 1 To EpsilonEff.NRows

                ' Frequencies are in GHz. For example, 10 GHz gives omega = 2π × 1e10 ≈ 6.283e10
                ' rad/s.
                Dim omega As Double = 2 * System.Math.PI * MechanismList1.FrequencyList(k, 1) * 1.0E+09

                Dim Epsilon As Complex = toComplex(EpsilonEff(k, 2), EpsilonEff(k, 3))
                Dim Gamma As Complex = GammaFromEpsEff(Epsilon, MechanismList1.FrequencyList(k, 1))

                Dim z As Complex = toComplex(Z0(k, 2), Z0(k, 3))

                ' This uses R + jωL = γZ0. The real part is stored as R and the imaginary part
                ' divided by omega as L.
                Dim C As Complex = Gamma * z
                RLGC(k, 2) = C.Re
                RLGC(k, 3) = C.Im / omega

                ' This uses G + jωC = γ/Z0 the same way. The real part becomes G and the imaginary
                ' part divided by omega becomes C.
                C = Gamma / z
                RLGC(k, 4) = C.Re
                RLGC(k, 5) = C.Im / omega

                ' 20.95845 is 2π × 1e9 / c with c = 299792458 m/s, which is the free-space phase
                ' constant in rad/m per GHz. Dividing by it gives the phase constant relative to
                ' free space. For example, at 10 GHz a Gamma.Im of about 419.17 rad/m gives 2.0.
                PropagationConst(k, 2) = Gamma.Im / (20.95845 * MechanismList1.FrequencyList(k, 1)) 'relative phase constant
                ' 0.086858896 is 20·log10(e)/100, which converts Np/m to dB/cm. For example, a
                ' Gamma.Re of 10 Np/m gives about 0.869 dB/cm.
                PropagationConst(k, 3) = 0.086858896 * Gamma.Re 'loss in dB/cm

            Next

            ' The output order must match GetOutputNames: RLGC first, propagation constant second.
            Return Output

        End Function


    End Class

    ''' <summary>
    ''' This class computes the result of Z0GammaFromEpsEff from effective dielectric constant and
    ''' one capacitance value. Clone relies on Serializable as in Post_RLGC.
    ''' </summary>
    <Serializable()>
    Public Class Post_Z0Gamma
        Implements System.ICloneable

        Private myPullDownSelection1 As Integer = -1, myPullDownSelection2 As Integer = -1, myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""


        ''' <summary>
        ''' This makes a deep copy by binary serialization, so every field added later must be
        ''' serializable.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New System.IO.MemoryStream()
            Dim f As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, System.IO.SeekOrigin.Begin)
            Return f.Deserialize(s)
        End Function

        ''' <summary>
        ''' Return false since multiple measurement description does not depend on the particular measurement
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False 'return true if instance of this class handles all multiple measurements at once using a RealEnsembleVector 
            End Get
        End Property
        ''' <summary>
        ''' Return the index of the measurement ensemble holding the frequency list
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0 '0 if no frequency list
            End Get
        End Property
        ''' <summary>
        ''' Return the index of the measurement ensemble holding the time list if time-domain data
        ''' </summary>
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1 '-1 if no time list
            End Get
        End Property

        ''' <summary>
        ''' Return a string describing how the post-processor uses the input mechanism values
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Return a description of how the text contents is used to define the constants defined as textbox contents.  Return "" if none.  A vector of RealEnsembles will be the constants.
        ''' </summary>
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Set the textbox contents after the user enters them
        ''' </summary>
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ''' <summary>
        ''' Return an array of booleans to reset the simulation measurements if the inst state is changed after the pull down selection is set
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                'reset only has an effect if SetFileExtensions includes a file extension with a pullDownList with a non-zero length
                'if reset on pull down select is false, then the pull down selection will be a constant whether or not the instrument state is changed after the pull down selection is set
                'if reset on pulldown select is True, then the instrument state is dynamic the pulldown list will reset to zero when the instrument state is changed
                'see Agilent Function Reference Help for information on the definition of dynamic constant
                Return {False, False, False}
            End Get
        End Property


        ''' <summary>
        ''' Return an array of strings describing the name of each column in the output measurement
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Effective Dielectric Constant (.complex)", _
                        "Capacitance per unit length (pf/cm)"}
            End Get
        End Property


        ''' <summary>
        ''' Return extensions of the files that we want to appear in the pull down list
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".complex", ".meas", ".parameter", ".meas_archive", ".sumofparameters", ".sumofparameters_archive"}
            End Get
        End Property


        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Set selections in each of the pulldown lists if exists
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' The array must hold at least three elements. With a shorter one, the earlier
                ' selections are already set when the indexing throws.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set

        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the characteristic impedance of a transmission line from the effective dielectric constant and the capactitance per unit length of the line. ", vbCrLf, "See A. Example and R. Sample, ""Transmission Line Capacitance Measurement,"" IEEE Microwave and Guided Wave Letters, vol. 1, no. 9, pp. 243-245, Sept. 1991 and R. Sample and A. Example, ""Characteristic Impedance Determination using Propagation Constant Measurement,"" IEEE Microwave and Guided Wave Letters, vol. 1, no. 6, pp. 141-143, June 1991.", vbCrLf, "Written by Alex Example."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Calcuate Z0 from effective dielectric constant"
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
        ''' translate data in post processor.
        ''' </summary>
        ''' <param name="MechValues">mechanism values</param>
        ''' <param name="MechanismList1">mechanism list 1</param>
        ''' <param name="MultipleModelInput">output from calibratemeasurement if ModelAllMultipleMeasurementsAtOnce is True, Other wise MultipleModelInput() will contain one instrment state</param>
        ''' <returns>an array of models.  If numbers of tpyes of models are different, then subsequent measurements will appear in the extra data page in the post processor application if the instUseExtraResultDataPages is True</returns>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim EpsilonEff As RealMatrix = MechValues(0).getSParams(MechanismList1)
            ' The second input is a single mechanism value, not a matrix, so one capacitance
            ' applies at every frequency.
            Dim Capacitance As Double = MechValues(1).MechanismValue(MechanismList1)

            If EpsilonEff.NCols <> 3 Then
                MechanismList1.ErrorReport = "The effective dielectric contant file did not have three columns"
                MechanismList1.FatalError = True
                Return ToArray(EpsilonEff)
            End If

            ' Zero and negative capacitances are rejected before the derivation runs.
            If Capacitance <= 0 Then
                MechanismList1.ErrorReport = "The capactiance was not positive"
                MechanismList1.FatalError = True
                Return ToArray(EpsilonEff)
            End If

            ' Only the first three columns of the result are copied, so the output always has
            ' three columns.
            Dim Z0Gamma As RealMatrix = Z0GammaFromEpsEff(EpsilonEff, Capacitance)

            Dim Output As New RealMatrix(EpsilonEff.NRows, 3, ".complex")
            Output.Vector(1) = Z0Gamma.Vector(1)
            Output.Vector(2) = Z0Gamma.Vector(2)
            Output.Vector(3) = Z0Gamma.Vector(3)
            Return ToArray(Output)

        End Function


    End Class

    <Serializable()>
    Partial Public Class Post_Z0_from_GammaRL
        Implements System.ICloneable

        ''' <summary>
        ''' This class declares inputs, output column names and description for deriving Z0 from
        ''' effective dielectric constant, R and L.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1, myPullDownSelection2 As Integer = -1, myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""


        ''' <summary>
        ''' This makes a deep copy by binary serialization, so every field must be serializable.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim s As New System.IO.MemoryStream()
            Dim f As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            f.Serialize(s, Me)
            s.Seek(0, System.IO.SeekOrigin.Begin)
            Return f.Deserialize(s)
        End Function

        ''' <summary>
        ''' Return false since multiple measurement description does not depend on the particular measurement
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False 'return true if instance of this class handles all multiple measurements at once using a RealEnsembleVector 
            End Get
        End Property
        ''' <summary>
        ''' Return the index of the measurement ensemble holding the frequency list
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                ' Index 0 is the effective dielectric constant input, matching the description's
                ' note on where output frequencies come from.
                Return 0 '0 if no frequency list
            End Get
        End Property
        ''' <summary>
        ''' Return the index of the measurement ensemble holding the time list if time-domain data
        ''' </summary>
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1 '-1 if no time list
            End Get
        End Property

        ''' <summary>
        ''' Return a string describing how the post-processor uses the input mechanism values
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Return a description of how the text contents is used to define the constants defined as textbox contents.  Return "" if none.  A vector of RealEnsembles will be the constants.
        ''' </summary>
        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Set the textbox contents after the user enters them
        ''' </summary>
        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal value As String)
                myTextBoxContents = value
            End Set
        End Property
        ''' <summary>
        ''' Return an array of booleans to reset the simulation measurements if the inst state is changed after the pull down selection is set
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                'reset only has an effect if SetFileExtensions includes a file extension with a pullDownList with a non-zero length
                'if reset on pull down select is false, then the pull down selection will be a constant whether or not the instrument state is changed after the pull down selection is set
                'if reset on pulldown select is True, then the instrument state is dynamic the pulldown list will reset to zero when the instrument state is changed
                'see Agilent Function Reference Help for information on the definition of dynamic constant
                Return {False, False, False}
            End Get
        End Property


        ''' <summary>
        ''' Return an array of strings describing the name of each column in the output measurement
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Effective Dielectric Constant (.complex)", _
                        "Resistance per unit length, R (ohm/m, .complex)", _
                        "Inductance per unit length, L (H/m, .complex)"}
            End Get
        End Property


        ''' <summary>
        ''' Return extensions of the files that we want to appear in the pull down list
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".complex", ".meas", ".meas_archive"}
            End Get
        End Property


        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Return selection if such a selection is created, null otherwise
        ''' </summary>
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Set selections in each of the pulldown lists if exists
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' The array must hold at least three elements. With a shorter one, the earlier
                ' selections are already set when the indexing throws.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set

        End Property


        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the characteristic impedance Z0 from the effective dielectric constant, the resistance per unit length (R), and the inductance per unit length (L) of a transmission line.", vbCrLf, "The units are Frequency (GHz), effective dielectric constant (real part in Np/m, imaginary part in rad/m), R (ohm/m), and L (H/m).", vbCrLf, "By default, the frequency list for the output is taken from the effective permittivity input.", vbCrLf, "Written by Jordan Demo."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Calculate Z0 from effective dielectric constant, R, and L"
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
        ''' Use to generate a name for the result in case you do not want to return the name of the simulation
        ''' </summary>
        Public ReadOnly Property GetOutputNames() As String()
            Get
                ' Only the first output gets a fixed name.
                Return {"\Z0", Nothing}
            End Get
        End Property

    

        ''' <summary>
        ''' Z0 = (R + j omega L) / gamma at each frequency, with the propagation constant gamma from the
        ''' effective dielectric constant; R and L are read from column 2 of their inputs, row by row.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()
            Dim EpsilonEff As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Resistance As RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim Inductance As RealMatrix = MechValues(2).getSParams(MechanismList1)

            If EpsilonEff.NCols <> 3 Then
                MechanismList1.ErrorReport = "The effective dielectric contant file did not have three columns"
                MechanismList1.FatalError = True
                Return ToArray(EpsilonEff)
            End If
            If Resistance.NRows <> EpsilonEff.NRows Or Inductance.NRows <> EpsilonEff.NRows Then
                MechanismList1.ErrorReport = "R and L must have the frequencies of the effective dielectric constant"
                MechanismList1.FatalError = True
                Return ToArray(EpsilonEff)
            End If

            Dim Output As New RealMatrix(EpsilonEff.NRows, 3, ".complex")
            Output.Vector(1) = EpsilonEff.Vector(1)
            For i As Integer = 1 To EpsilonEff.NRows
                Dim Frequency As Double = EpsilonEff.Element(i, 1)
                Dim gamma As Complex = GammaFromEpsEff(toComplex(EpsilonEff.Element(i, 2), EpsilonEff.Element(i, 3)), Frequency)
                Dim Z0 As Complex = toComplex(Resistance.Element(i, 2), 2 * Math.PI * Frequency * 1.0E+9 * Inductance.Element(i, 2)) / gamma
                Output.Element(i, 2) = Z0.Re
                Output.Element(i, 3) = Z0.Im
            Next
            Return ToArray(Output)
        End Function

    End Class

    ''' <summary>
    ''' Normalizes the phase of the waves of a .wnp matrix so that, in each drive state, the incident
    ''' wave of the driven port has zero phase at the fundamental; every other row (harmonic) is turned
    ''' by the same time shift, i.e. by that phase times its frequency over the fundamental frequency.
    ''' The fundamental is the row whose frequency lies closest to NormFreq, or the first row when
    ''' NormFreq is not a number.
    ''' </summary>
    Public Sub NormalizeFundamental(ByRef DataIn As RealMatrix, ByVal NormFreq As String)
        Dim FundamentalSpotNumber As Integer = 1
        If IsNumericInternational(NormFreq) Then
            Dim Frequency As Double = ValInternational(NormFreq)
            Dim Diff As Double = Double.MaxValue
            For Index As Integer = 1 To DataIn.NRows
                If Math.Abs(DataIn.Element(Index, 1) - Frequency) < Diff Then
                    FundamentalSpotNumber = Index
                    Diff = Math.Abs(DataIn.Element(Index, 1) - Frequency)
                End If
            Next
        End If
        Dim NPorts As Integer = DataIn.NPorts
        For PList As Integer = 1 To NPorts
            Dim StartPt As Integer = (PList - 1) * 4 * NPorts
            ' The a wave of port PList in drive state PList.
            Dim RefColumn As Integer = 2 + StartPt + 4 * (PList - 1)
            If RefColumn + 1 > DataIn.NCols Then Exit Sub
            Dim FactAbsSum As Double = Arg(toComplex(DataIn.Element(FundamentalSpotNumber, RefColumn), DataIn.Element(FundamentalSpotNumber, RefColumn + 1)))
            For II As Integer = 1 To DataIn.NRows
                Dim A As Double = FactAbsSum * DataIn.Element(II, 1) / DataIn.Element(FundamentalSpotNumber, 1)
                Dim FactAbs As New Complex(Math.Cos(A), Math.Sin(A))
                For PP As Integer = 2 + StartPt To StartPt + 4 * NPorts Step 2
                    Dim Tmp As New Complex(DataIn.Element(II, PP), DataIn.Element(II, PP + 1))
                    Tmp = Tmp / FactAbs
                    DataIn.Element(II, PP) = Tmp.Re
                    DataIn.Element(II, PP + 1) = Tmp.Im
                Next
            Next
        Next
    End Sub
End Module
