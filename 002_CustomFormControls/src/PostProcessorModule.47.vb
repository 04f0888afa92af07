' Holds post-processor classes for microcalorimeter calibration. Each one answers configuration
' queries through read-only properties: input labels, accepted file extensions, title, description
' and result extension. Where getRealMatrix is shown, it fetches every positional input through
' getSParams with the same mechanism list. It then builds a three-column matrix sized by the first
' input's rows, copies that input's first column as the frequency axis and fills column 2 row by
' row with a closed-form formula. Write-only setters store text-box and pull-down choices in
' private fields, and Clone makes a deep copy with a BinaryFormatter round trip through a
' MemoryStream.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

Partial Public Module PostProcessorModule

#Region "waveguideCorrection"
    Partial Public Class Post_WaveguideIntrinsicCorrection
        Implements ICloneable
        'Post_WaveguideIntrinsicCorrection	Waveguide intrinsic correction

        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()
            'Normal for models that do not take multiple measurements

            Dim gamma_FS As Complex_Number_Class.RealMatrix = MechValues(0).getSParams(MechanismList1)     'calorimeter with short ;meas
            ' Each input is taken by position and turned into a matrix by getSParams against the
            ' same mechanism list. The call is resolved at run time because the array elements are
            ' typed Object.
            Dim gamma_3FS As Complex_Number_Class.RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim Sum_gamma_FS_gamma_3FS As Complex_Number_Class.RealMatrix = MechValues(2).getSParams(MechanismList1)
            Dim eta_RTFS As Complex_Number_Class.RealMatrix = MechValues(3).getSParams(MechanismList1)

            ' The result has the same row count as gamma_FS and three columns tagged ".complex".
            ' Column 3 is never assigned in the loop below, so it keeps whatever the constructor
            ' puts there.
            Dim gamma_eff_em As Complex_Number_Class.RealMatrix

            gamma_eff_em = New Complex_Number_Class.RealMatrix(gamma_FS.NRows, 3, ".complex")
            gamma_eff_em.Vector(1) = gamma_FS.Vector(1) 'set the first colum to be the frequency column from the F0 parameter

            'the following code calculates valeus in the second column
            Dim i As Integer, gamma_eff_F As Complex_Number_Class.Complex, Eta_gc_F As Double
            ' The row count comes from gamma_FS alone. The other three matrices are read with the
            ' same i, so each must have at least as many rows, and rows are paired by index, not
            ' by matching frequency values.
            For i = 1 To gamma_FS.NRows 'loop through all indices

                ' gamma_eff_F is built from eta_RTFS, using columns 2 and 3 of the row as the two
                ' arguments to toComplex. Only its magnitude is used afterwards.
                gamma_eff_F = Complex_Number_Class.modComplexFunctions.toComplex(eta_RTFS.Element(i, 2), eta_RTFS.Element(i, 3))

                ' The power-like inputs are used as real scalars from column 2. The second term
                ' squares (1 - |gamma_eff_F|), with no squared magnitude inside it. Example:
                ' gamma_FS=3, gamma_3FS=1, sum=1 and |gamma_eff_F|=0.5 give 2/1.25 - 0.25/1.25 =
                ' 1.6 - 0.2 = 1.4. With a zero magnitude the same inputs give 2/1 - 1 = 1. A zero
                ' sum produces a Double infinity or NaN instead of an exception.
                Eta_gc_F = (gamma_FS.Element(i, 2) - gamma_3FS.Element(i, 2)) / _
                (Sum_gamma_FS_gamma_3FS.Element(i, 2) * (1 + (Complex_Number_Class.modComplexFunctions.Abs(gamma_eff_F) ^ 2))) - _
                ((1 - (Complex_Number_Class.modComplexFunctions.Abs(gamma_eff_F)) ^ 2) / (1 + (Complex_Number_Class.modComplexFunctions.Abs(gamma_eff_F) ^ 2)))
                ' Only column 2 of the row is written; the frequency in column 1 was already
                ' copied before the loop.
                gamma_eff_em.Element(i, 2) = Eta_gc_F
            Next
            ' The finished matrix goes through ToArray to form the Object() that the method
            ' returns.
            Return ToArray(gamma_eff_em)
        End Function
    End Class

    ''' <summary>
    ''' Clone depends on this attribute: BinaryFormatter.Serialize throws if the class, or the type
    ''' of any non-null field such as myMechanismList2, is not serializable.
    ''' </summary>
    <Serializable()> _
    Public Class Post_WaveguideCorrection
        Implements ICloneable

        'private variable definitions
        Dim myPullDownSelection1 As Integer = -1
        ''' <summary>
        ''' These fields keep their defaults of -1 and empty text until the host calls
        ''' setPullDownSelections or setTextBoxContents.
        ''' </summary>
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""
        Dim myNoiseMechanismName As String = ""
        Dim myMechanismList2 As Complex_Number_Class.MechanismList

        Dim myFirstPass As Boolean = True

        ''' <summary>
        ''' Serializing Me and reading it back gives a new object graph that shares no references
        ''' with this instance. The stream must be rewound to position 0 before Deserialize,
        ''' otherwise it would read from the end.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim strm As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(strm, Me)
            strm.Seek(0, SeekOrigin.Begin)
            Return binFormatter.Deserialize(strm)
        End Function 'Clone


        ''' <summary>
        ''' This and the following read-only properties return constants, so their answers never
        ''' depend on instance state or on the setters.
        ''' </summary>
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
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

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ("")
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds one flag for each of the three pull-down slots that setPullDownSelections stores.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Returns eight labels; getRealMatrix reads MechValues(0) through MechValues(7), the same
        ''' count, by position.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return ({"Power of the thermopile with short attached, P_FS (W, .power)", "Power, P_3FS (W, .power)", "Power, P_SD (W, .power)", _
                         "Power at side arm (port 3) when thermistor showed P_SD, P_3S (W, .power)", _
                         "Reflection coefficient of the calorimeter terminated with flush short, Gamma_FS (.s1p)", _
                         "Reflection coefficient of the signal generator, Gamma_GE (.s1p)", "Uncorrected reflection coefficient of the thermistor mount, Gamma_SD (.s1p)", _
                         "Thermistor-mount uncorrected effective efficiency, Eta_SD (.complex)"})
            End Get
        End Property


        ''' <summary>
        ''' Lists the extensions accepted for inputs; .power and .s1p are the ones named in the
        ''' labels above.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return ({".meas", ".complex", ".parameter", ".sumofparameters", ".s1p", ".s3p", ".power"})
            End Get
        End Property

        ''' <summary>
        ''' All three pull-down lists are Nothing, so this processor supplies no pull-down entries.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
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
        ''' Reads indices 0 to 2 without a length check, so the array must hold at least three
        ''' elements or an IndexOutOfRangeException is raised.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates the waveguide correction factor for the microcalorimeter-bolometer mount calibration.", _
                        Nothing, _
                        "The default frequency list is determined from the measurements passed as the first parameter.", _
                        Nothing, _
                        "Written by Alex Morgan and Chris Hale"}
            End Get
        End Property

        ''' <summary>
        ''' Matches the ".complex" tag given to the result matrix built in getRealMatrix.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim strLocalTitle As String
                strLocalTitle = "Calculate the waveguide correction factor for the microcalorimeter-bolometer mount calibration"
                Return (strLocalTitle)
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
        ''' Computes a correction factor h_c for each row. All eight inputs are fetched before the
        ''' loop, so a failure in any getSParams call stops the method before any row is filled.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            'Normal for models that do not take multiple measurements

            Dim Gamma_FSFE As Complex_Number_Class.RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim P_quiescentFE As Complex_Number_Class.RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim P_RFSD As Complex_Number_Class.RealMatrix = MechValues(2).getSParams(MechanismList1)
            Dim etaSD As Complex_Number_Class.RealMatrix = MechValues(3).getSParams(MechanismList1)
            ' Positions 4 to 6 supply reflection data that is read as complex values below.
            ' Positions 0 to 3 and 7 are used only as real scalars from column 2.
            Dim gamma_GE As Complex_Number_Class.RealMatrix = MechValues(4).getSParams(MechanismList1)
            Dim Gamma_FSSD As Complex_Number_Class.RealMatrix = MechValues(5).getSParams(MechanismList1)
            Dim Gamma_SD As Complex_Number_Class.RealMatrix = MechValues(6).getSParams(MechanismList1)
            Dim EtaFSSD As Complex_Number_Class.RealMatrix = MechValues(7).getSParams(MechanismList1)

            Dim EtaSDFE As Complex_Number_Class.RealMatrix

            ' Both the row count and the frequency column come from input 0; every other input
            ' must have at least that many rows, paired by index.
            EtaSDFE = New Complex_Number_Class.RealMatrix(Gamma_FSFE.NRows, 3, ".complex")
            EtaSDFE.Vector(1) = Gamma_FSFE.Vector(1)

            Dim gamma_eff_SD As Complex_Number_Class.Complex
            Dim gamma_eff_FE As Complex_Number_Class.Complex
            Dim gamma_eff_RF As Complex_Number_Class.Complex
            ' denominator = P_quiescentFE / (etaTERM * |1 - gamma_eff_FE*gamma_eff_SD|^2). A zero
            ' etaTERM or a zero mismatch term yields a Double infinity instead of an exception.
            Dim denominator As Double
            ' h_c = Gamma_FSFE/(denominator*(1+|gamma_eff_SD|^2)) -
            ' (1-|gamma_eff_SD|^2)/(1+|gamma_eff_SD|^2). Example with all reflection magnitudes
            ' zero: etaSD=1, P_RFSD=2 and EtaFSSD=1 give etaTERM=0.5. Then P_quiescentFE=1 gives
            ' denominator=2, and Gamma_FSFE=3 gives h_c = 1.5 - 1 = 0.5.
            Dim h_c As Double

            'the following code calculates values in the second column
            Dim i As Integer
            For i = 1 To Gamma_FSFE.NRows 'loop through all indices

                ' The names do not follow the source matrices. gamma_eff_SD comes from gamma_GE,
                ' gamma_eff_FE from Gamma_FSSD and gamma_eff_RF from Gamma_SD, so trace each value
                ' by its source rather than by its name.
                gamma_eff_SD = Complex_Number_Class.modComplexFunctions.toComplex(gamma_GE.Element(i, 2), gamma_GE.Element(i, 3))
                gamma_eff_FE = Complex_Number_Class.modComplexFunctions.toComplex(Gamma_FSSD.Element(i, 2), Gamma_FSSD.Element(i, 3))
                gamma_eff_RF = Complex_Number_Class.modComplexFunctions.toComplex(Gamma_SD.Element(i, 2), Gamma_SD.Element(i, 3))
                '         h(c) = (losses in termination and TIS)/(Incident power at flush short)
                'This is divided by the effectivity of the thermistor mount

                'thermistor effectivity
                Dim etaTERM As Double
                ' Visual Basic evaluates / and * left to right, so this computes ((etaSD / P_RFSD)
                ' * EtaFSSD * (1 - |gamma_eff_RF|^2)) / |1 - gamma_eff_FE*gamma_eff_RF|^2. The
                ' complex product is formed before Abs, so the phases of both reflection terms
                ' affect the result.
                etaTERM = etaSD.Element(i, 2) / P_RFSD.Element(i, 2) * EtaFSSD.Element(i, 2) * (1 - Complex_Number_Class.modComplexFunctions.Abs(gamma_eff_RF) ^ 2) / Complex_Number_Class.modComplexFunctions.Abs(1 - gamma_eff_FE * gamma_eff_RF) ^ 2

                'Calculating the effectivity at 1st mismatch plane
                denominator = P_quiescentFE.Element(i, 2) / (etaTERM * Complex_Number_Class.modComplexFunctions.Abs(1 - gamma_eff_FE * gamma_eff_SD) ^ 2)
                'Calculate the correction factor
                h_c = Gamma_FSFE.Element(i, 2) / (denominator * (1 + Complex_Number_Class.modComplexFunctions.Abs(gamma_eff_SD) ^ 2)) - _
                    (1 - Complex_Number_Class.modComplexFunctions.Abs(gamma_eff_SD) ^ 2) / (1 + Complex_Number_Class.modComplexFunctions.Abs(gamma_eff_SD) ^ 2)
                ' Only column 2 is written for each row.
                EtaSDFE.Element(i, 2) = h_c
            Next

            Return ToArray(EtaSDFE)

        End Function

    End Class

    ''' <summary>
    ''' Has the same configuration surface and Clone as Post_WaveguideCorrection. The input labels,
    ''' extensions, texts and the formula in getRealMatrix differ.
    ''' </summary>
    <Serializable()> _
    Public Class Post_UncorrectedCalorimeterEfficiency
        Implements ICloneable

        'private variable definitions
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""
        Dim myNoiseMechanismName As String = ""
        Dim myMechanismList2 As Complex_Number_Class.MechanismList

        Dim myFirstPass As Boolean = True

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim strm As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(strm, Me)
            strm.Seek(0, SeekOrigin.Begin)
            Return binFormatter.Deserialize(strm)
        End Function 'Clone

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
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

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ("")
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Returns four labels, read by getRealMatrix as positions 0 to 3.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return ({"Voltage RF Off V1 (V, .voltage)", "Voltage RF On V2 (V, .voltage)", _
                         "Power from thermopile when RF Off P1 (W, .power)", "Power from thermopile when RF On P2 (W, .power)"})
            End Get
        End Property


        ''' <summary>
        ''' Lists the extensions accepted for inputs; .voltage and .power are the ones named in the
        ''' labels above.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return ({".voltage", ".power", ".complex", ".meas"})
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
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
        ''' Reads indices 0 to 2 without a length check, so the array must hold at least three
        ''' elements or an IndexOutOfRangeException is raised.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates uncorrected effective efficiency of a microcalorimeter-bolometer", _
                        Nothing, _
                        "The default frequency list is determined from the measurements passed as the first parameter.", _
                        Nothing, _
                        "Written by Alex Morgan and Chris Hale."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim strLocalTitle As String
                strLocalTitle = "Calculate the uncorrected effective efficiency of a microcalorimeter"
                Return (strLocalTitle)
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

        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            'Normal for models that do not take multiple measurements

            Dim V1 As Complex_Number_Class.RealMatrix = MechValues(0).getSParams(MechanismList1)
            ' Inputs 1 to 3 are read row by row against V1's row count, so each needs at least as
            ' many rows as V1.
            Dim V2 As Complex_Number_Class.RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim P1 As Complex_Number_Class.RealMatrix = MechValues(2).getSParams(MechanismList1)      'P_1
            Dim P2 As Complex_Number_Class.RealMatrix = MechValues(3).getSParams(MechanismList1)    'P_2

            Dim EtaSD As Complex_Number_Class.RealMatrix
            ' invk1 and invk2 hold the voltages V1 and V2, and k and deltak hold the powers P1 and
            ' P2, each taken from column 2 of its row.
            Dim invk1 As Double
            Dim invk2 As Double
            Dim k As Double
            Dim deltak As Double


            ' Both the row count and the frequency column come from V1.
            EtaSD = New Complex_Number_Class.RealMatrix(V1.NRows, 3, ".complex")
            EtaSD.Vector(1) = V1.Vector(1)

            Dim i As Integer
            For i = 1 To V1.NRows 'loop through all indices
                invk1 = V1.Element(i, 2)
                invk2 = V2.Element(i, 2)
                k = P1.Element(i, 2)
                deltak = P2.Element(i, 2)

                Dim gamma As Double
                Dim deltaGamma As Double

                ' gamma is the voltage ratio V2/V1 and deltaGamma is the power ratio P2/P1. A zero
                ' V1 or P1 gives a Double infinity or NaN instead of an exception.
                gamma = invk2 / invk1
                deltaGamma = deltak / k

                Dim Eta As Double
                ' Eta = (1 - gamma^2)/(deltaGamma - gamma^2). Example: V1=2, V2=1, P1=2 and P2=2.5
                ' give gamma=0.5 and deltaGamma=1.25, so Eta = 0.75/1.0 = 0.75. When deltaGamma
                ' equals gamma^2, the denominator is zero.
                Eta = (1 - gamma ^ 2) / (deltaGamma - gamma ^ 2)
                EtaSD.Element(i, 2) = Eta
            Next
            ' The filled matrix goes through ToArray to form the Object() return; column 3 is not
            ' assigned in the loop.
            Return ToArray(EtaSD)
        End Function

    End Class

    <Serializable()> _
    Partial Public Class Post_CalorimeterSelfCalibratedEfficiency
        Implements ICloneable

        'private variable definitions
        Dim myPullDownSelection1 As Integer = -1
        ''' <summary>
        ''' These fields keep their defaults until the host calls the setters below. They are part
        ''' of the graph copied by Clone.
        ''' </summary>
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""
        Dim myNoiseMechanismName As String = ""
        Dim myMechanismList2 As Complex_Number_Class.MechanismList

        Dim myFirstPass As Boolean = True

        ''' <summary>
        ''' Makes a deep copy by the same serialize, rewind and deserialize round trip as the other
        ''' classes, so every non-null field value must be serializable.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim strm As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(strm, Me)
            strm.Seek(0, SeekOrigin.Begin)
            Return binFormatter.Deserialize(strm)
        End Function 'Clone

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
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

        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ("")
            End Get
        End Property

        Public ReadOnly Property getTextBoxDescription() As String
            Get
                Return ("")
            End Get
        End Property

        Public WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property

        ''' <summary>
        ''' Returns six labels that mix .complex, .power and .s1p inputs.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return ({"Uncorrected effectivity efficiency (.complex)", "Power disspated in TM, TIS and flush short in gc measurement " & _
                         "(calcualted from thermopile voltage reading .power)", "Power dissipated in TM in gc measurement (calculated from interpolated thermopile voltage reading .power)", _
                         "Incident power on flush short in gc measurement divided by efficiency of TM (calculated from wave parameter .power)", _
                         "Reflection coefficient of the thermister mount, Gamma_M (.s1p)", "Reflection coefficient of the flush short in gc measurement, Gamma_FS (.s1p)"})
            End Get
        End Property


        ''' <summary>
        ''' Lists the extensions accepted for inputs. .s3p and .voltage are not included, so files
        ''' with those extensions are not among the offered types.
        ''' </summary>
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return ({".meas", ".complex", ".parameter", ".sumofparameters", ".power", ".s1p"})
            End Get
        End Property

        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return Nothing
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
        ''' Reads indices 0 to 2 without a length check, so the array must hold at least three
        ''' elements or an IndexOutOfRangeException is raised.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Return {"This post processor calculates effective efficiency of waveguide calorimeter with self-calibration method", _
                        Nothing, _
                        "The default frequency list is determined from the measurements passed as the first parameter.", _
                        Nothing, _
                        "Written by Alex Morgan and Chris Hale."}
            End Get
        End Property

        ''' <summary>
        ''' Returns the extension ".complex", the same as the other two classes.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim strLocalTitle As String
                strLocalTitle = "Calculate the effective efficiency of a waveguide microcalorimeter with self-calibration method"
                Return (strLocalTitle)
            End Get
        End Property

        ''' <summary>
        ''' Both condition properties return Nothing, as in the other classes, so no condition
        ''' locations or names are declared.
        ''' </summary>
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

#End Region


End Module
