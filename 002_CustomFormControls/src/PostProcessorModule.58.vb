' Three post-processors sit in one partial module and follow the same property pattern. The host
' reads input names, file extensions, pull-down lists, titles and result extensions to build its
' interface, then passes the user's pull-down choices back through setPullDownSelections.
' Post_Cascade_S4Ps and Post_PowerDirectComparisonSystem compute their results in getRealMatrix.
' It fetches each input's RealMatrix through getSParams, indexed in the same order as getNameList.
' The stored selections steer that calculation, so they must be set before getRealMatrix runs.
' Clone makes a deep copy of the object, including those selections, by serializing it and reading
' it back.
Imports Agilent.SA.Vsa
Imports Agilent.SA.Vsa.VSAX914A
Imports System.Math
Imports System.IO
Imports System.Text.RegularExpressions
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions

Partial Module PostProcessorModule
    <Serializable()> Partial Public Class Post_Cascade_S4Ps
        Implements System.ICloneable
        ''' <summary>
        ''' Deep copy by a binary serialization round trip, so every field must be serializable,
        ''' which the Serializable attribute on the class allows for these plain fields. The caller
        ''' gets a new instance with its own selections and text.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim mstream As New MemoryStream
            Dim binaryFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            binaryFormatter.Serialize(mstream, Me)
            ' Serialize leaves the stream position at the end, so it must be rewound or
            ' Deserialize would have nothing left to read.
            mstream.Seek(0, SeekOrigin.Begin)
            Return binaryFormatter.Deserialize(mstream)
        End Function
        ''' <summary>
        ''' False, together with the empty string from getMultipleMeasurements, reports that no
        ''' multi-measurement input is requested.
        ''' </summary>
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
        ''' Holds whatever the host writes through setTextBoxContents; getTextBoxDescription returns
        ''' an empty label.
        ''' </summary>
        Dim myTextBoxContents As String = ""
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property
        ' The error boxes (input 0) give the frequency list; there is no time list.
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 0
            End Get
        End Property
        ''' <summary>
        ''' Returns -1, so no input is named as the source of a time list.
        ''' </summary>
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' One flag per pull-down list, all False, in the same order as getPullDownList1 to
        ''' getPullDownList3.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' The position of each name is the MechValues index read in getRealMatrix: 0 is the
        ''' error-box four-port, 1 is the adapter four-port.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Calibration Error Boxes (.s4p)", "Adapters at the ports (.s4p)"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".s4p", ".meas"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' The chosen index (0 none, 1 left, 2 right, 3 both) is stored as
                ' myPullDownSelection1 and passed unchanged to S4PintoS2P for the error-box file.
                Return {"Don't Reverse Ports of Error Boxes", _
                        "Reverse Ports of only the Left Error Box", _
                        "Reverse Ports of only the Right Error Box", _
                        "Reverse Ports of both Error Boxes"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' The index from this list becomes myPullDownSelection2, which is passed to
                ' S4PintoS2P for the adapter file.
                Return {"Don't Reverse Ports of Adapters", _
                        "Reverse Ports of only the Left Adapter", _
                        "Reverse Ports of only the Right Adapter", _
                        "Reverse Ports of both Adapters"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' These have no initializer, so before any selection arrives they are 0, the first entry
        ''' ("Don't Reverse") of each list.
        ''' </summary>
        Dim myPullDownSelection1 As Integer
        Dim myPullDownSelection2 As Integer
        Dim myPullDownSelection3 As Integer
        ''' <summary>
        ''' The array must have at least three elements, or indexing throws
        ''' IndexOutOfRangeException. Values are copied as given, with no range check.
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
                ' VB array bounds are upper indices, so description(2) holds three strings,
                ' indices 0 to 2.
                Dim description(2) As String
                description(0) = "This post processor takes the Calibration Error Boxes described by the .s4p file and cascade it with the adapters described by the second .s4p file."
                description(0) = description(0) + " The port connection for cascading the Error Boxes (EB) with the Adapter (A) is the following: P1 -> P1EB, P2 -> P2EB, P3 -> P3A, P4 -> P4A, P3EB -> P1A, P4EB -> P2A. "
                description(0) = description(0) + "The Ports of the Error Boxes and the Adapters can be reversed before the cascade process."
                description(1) = "The resultant .s4p file can be used as the complete error boxes description to calibrate RAW measurements. "
                description(1) = description(1) + "The coupling between ports 1/2 and 3/4 of the final .s4p is assumed as 0."
                description(2) = "Adapted by Alex Morgan"
                Return description
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s4p"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Cascade Calibration Error Boxes with an adapter"
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing 'arbitrary size, null is OK. Measure_Electrical_Delay has element 0, LO_reflection has 0, LO_leakage has 0 & 1
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing 'arbitrary size, null is OK.
            End Get
        End Property
        ''' <summary>
        ''' Splits each four-port input into a left and a right two-port, cascades left with left
        ''' and right with right, then joins the two cascades back into one four-port. Rows are
        ''' indexed only by ErrorBox1.NRows, so the second input must share the first one's row
        ''' count and frequency order.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()
            Dim ErrorBox1 As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim ErrorBox2 As RealMatrix = MechValues(1).getSParams(MechanismList1)
            ' 33 columns hold the frequency plus 16 complex S-parameters as real/imaginary pairs:
            ' 1 + 16 × 2 = 33. Column 1 carries the frequency copied from the first input.
            Dim OutMatrix As New RealMatrix(ErrorBox1.NRows, 33, "")
            OutMatrix.DataType = ".s4p"
            OutMatrix.Vector(1) = ErrorBox1.Vector(1)

            ' Each two-port holder has 9 columns, frequency plus 4 complex S-parameters: 1 + 4 × 2
            ' = 9. All four take their frequency column from ErrorBox1.
            Dim Adapter1 As New RealMatrix(ErrorBox1.NRows, 9, "")
            Adapter1.DataType = ".s2p"
            Adapter1.Vector(1) = ErrorBox1.Vector(1)
            Dim Adapter2 As New RealMatrix(ErrorBox1.NRows, 9, "")
            Adapter2.DataType = ".s2p"
            Adapter2.Vector(1) = ErrorBox1.Vector(1)
            Dim Adapter3 As New RealMatrix(ErrorBox1.NRows, 9, "")
            Adapter3.DataType = ".s2p"
            Adapter3.Vector(1) = ErrorBox1.Vector(1)
            Dim Adapter4 As New RealMatrix(ErrorBox1.NRows, 9, "")
            Adapter4.DataType = ".s2p"
            Adapter4.Vector(1) = ErrorBox1.Vector(1)

            ' The first input is split into Adapter1 and Adapter2, the second into Adapter3 and
            ' Adapter4. Each call receives that input's port-reversal choice.
            S4PintoS2P(ErrorBox1, Adapter1, Adapter2, myPullDownSelection1)
            S4PintoS2P(ErrorBox2, Adapter3, Adapter4, myPullDownSelection2)

            ' These preallocated matrices are replaced by the objects returned from
            ' CascadeSParameters just below.
            Dim S2PCascadeA As New RealMatrix(ErrorBox1.NRows, 9, "")
            S2PCascadeA.DataType = ".s2p"
            S2PCascadeA.Vector(1) = ErrorBox1.Vector(1)
            Dim S2PCascadeB As New RealMatrix(ErrorBox1.NRows, 9, "")
            S2PCascadeB.DataType = ".s2p"
            S2PCascadeB.Vector(1) = ErrorBox1.Vector(1)

            ' Pairing Adapter1 with Adapter3 and Adapter2 with Adapter4 keeps each side of the
            ' first input with the same side of the second input.
            S2PCascadeA = Adapter1.CascadeSParameters(Adapter3)
            S2PCascadeB = Adapter2.CascadeSParameters(Adapter4)

            ' Rebuilds the four-port in OutMatrix from the two cascaded two-ports. The final
            ' argument 0 is passed as is.
            S2PintoS4P(OutMatrix, S2PCascadeA, S2PCascadeB, 0)

            ' One output, matching the single ".s4p" result extension.
            Return {OutMatrix}
        End Function


    End Class

    <Serializable()> Public Class Post_PowerDirectComparisonSystem
        Implements System.ICloneable
        ''' <summary>
        ''' Same serialization deep copy as in the cascade post-processor; the stream must be
        ''' rewound before Deserialize.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            'see http://www.codeproject.com/Articles/3128/What-WinForms-C-Developers-Need-to-Know-about-Seri
            Dim mstream As New MemoryStream
            Dim binaryFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            binaryFormatter.Serialize(mstream, Me)
            mstream.Seek(0, SeekOrigin.Begin)
            Return binaryFormatter.Deserialize(mstream)
        End Function
        'See TimeFrequencyMapPostProcessor.vb for an example of how to define additional functions and text-boxes
        'to accept user input in case you would like to implement someting like that.
        Sub New()
            MyBase.New()
        End Sub
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' 3 is the index in getNameList of "DUT power reading", which matches the description's
        ''' statement about the default frequency list.
        ''' </summary>
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 3
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return ""
            End Get
        End Property

        Dim myTextBoxContents As String = ""
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        ''' <summary>
        ''' -1 marks "no selection yet". In getRealMatrix, -1 in the first Select matches no case
        ''' and so keeps port-1 values, and the second Select treats -1 the same as 0.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' Index order matches MechValues(0) to MechValues(7) in getRealMatrix: DUT gamma, standard
        ''' gamma, generator gamma, DUT power, standard power, monitor with DUT, monitor with
        ''' standard, standard efficiency or calibration factor.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Reflection coefficient of device under test (.s1p or .s2p)", _
                        "Reflection coefficient of standard (.s1p or .s2p)", _
                        "Reflection coefficient of generator (.s1p)", _
                        "DUT power reading (.power)", _
                        "Standard power reading (.power)", _
                        "Power reading at the port 3 monitor when DUT is connected (.power)", _
                        "Power reading at the port 3 monitor when standard is connected (.power)", _
                        "Efficiency or calibration factor of standard (.complex)"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".w1p", ".s1p", ".s2p", ".complex", ".power"}
            End Get
        End Property
        ''' <summary>
        ''' Index 0 (or -1) reads columns 2–3 for both gammas, index 1 reads columns 8–9 for both,
        ''' index 2 reads columns 8–9 for the DUT only, and index 3 reads columns 8–9 for the
        ''' standard only.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Reflection coefficients (DUT and standard) both measured at port 1", _
                        "Reflection coefficients both measured at port 2", _
                        "Standard port 1, DUT port 2", _
                        "DUT port 1, Standard port 2"}
            End Get
        End Property
        ''' <summary>
        ''' Index 0 means Standarddata column 2 is used directly as the standard's efficiency. Index
        ''' 1 means it is first divided by 1 − |GammaStan|².
        ''' </summary>
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return {"Efficiency of standard was entered", _
                        "Calibration factor of standard was entered"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Needs an array of at least three elements, like the other post-processors' setters.
        ''' </summary>
        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                ' Eleven slots (0 to 10); only even indices are filled, so the odd ones stay
                ' Nothing.
                Dim description(10) As String
                description(0) = "This post processor determines the efficiency, calibration factor and relfection coefficient of a power meter."
                description(2) = "The efficiency and calibration factor are outputed as a .complex file and the reflection coefficient as a .s1p file."
                description(4) = "Efficiency definitions from second paragraph of section 2.1 (on page 3) of PELSALIO Technote 1397 Direct Comparison Transfer of Microwave Power Sensor Calibrations by M.P. Weidman"
                description(6) = "Calibration factor definitions from Eq 2-12 on page 19 of Application Note 1449-1 'Fundamentals of RF and Microwave Power Measurements (Part 1)'"
                description(8) = "The default frequency list is determined from the DUT power reading."
                description(10) = "Written by Jane Smith and John Carter."
                Return description
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Determine the efficiency, calibration factor, relfection coefficient and uncertainties of a power meter with the PELSALIO direct comparison system"
            End Get
        End Property

        ''' <summary>
        ''' Five names, one for each slot of the outputs array returned by getRealMatrix, in the
        ''' same order.
        ''' </summary>
        Public ReadOnly Property GetOutputNames As String() 'sets names for output which can be multiplied by another postprocessor
            Get
                Return {"\Efficiency", "\CalFactor", "\Gamma", "\CascadableGamma", "\Eff_CF_Gamma"}
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing 'arbitrary size, null is OK. Measure_Electrical_Delay has element 0, LO_reflection has 0, LO_leakage has 0 & 1
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing 'arbitrary size, null is OK.
            End Get
        End Property
        ''' <summary>
        ''' Computes, for each row, the DUT efficiency by direct comparison with the standard, then
        ''' the calibration factor. It returns five matrices: efficiency, calibration factor, DUT
        ''' gamma as .s1p, DUT gamma as the S11 of an .s2p, and a combined .complex.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput As Object()) As Object()

            Dim DUT As RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim Standard As RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim Generator As RealMatrix = MechValues(2).getSParams(MechanismList1)
            Dim DUTreading As RealMatrix = MechValues(3).getSParams(MechanismList1)
            Dim Standardreading As RealMatrix = MechValues(4).getSParams(MechanismList1)
            Dim DUTwithStanReading As RealMatrix = MechValues(5).getSParams(MechanismList1)
            Dim StanwithDUTreading As RealMatrix = MechValues(6).getSParams(MechanismList1)
            Dim Standarddata As RealMatrix = MechValues(7).getSParams(MechanismList1)
            ' Upper bound 4 gives five slots, indices 0 to 4.
            Dim outputs(4) As Object


            ' 3 columns hold frequency plus one real/imaginary pair. The loop writes only the real
            ' part (column 2) of efficiency and calibration factor.
            outputs(0) = New RealMatrix(DUT.NRows, 3, ".complex")
            outputs(1) = New RealMatrix(DUT.NRows, 3, ".complex")
            outputs(2) = New RealMatrix(DUT.NRows, 3, ".s1p")
            outputs(3) = New RealMatrix(DUT.NRows, 9, ".s2p")
            outputs(3).InitializeAsSParams()
            ' 7 columns hold frequency plus three pairs: efficiency real in column 2, calibration
            ' factor real in column 4, and DUT gamma in columns 6–7. Columns 3 and 5 are not
            ' assigned in the loop.
            outputs(4) = New RealMatrix(DUT.NRows, 7, ".complex")

            outputs(0).Vector(1) = DUT.Vector(1)
            outputs(1).Vector(1) = DUT.Vector(1)
            outputs(2).Vector(1) = DUT.Vector(1)
            outputs(3).Vector(1) = DUT.Vector(1)
            outputs(4).Vector(1) = DUT.Vector(1)

            ' Every input is read at row n with no frequency matching. Each one therefore needs at
            ' least DUT.NRows rows in the same frequency order as the DUT input.
            For n = 1 To DUT.NRows
                ' Defaults to columns 2 and 3, the first reflection pair. The Select below may
                ' replace either gamma with columns 8 and 9.
                Dim GammaDUT As New Complex(DUT.Element(n, 2), DUT.Element(n, 3))
                Dim GammaStan As New Complex(Standard.Element(n, 2), Standard.Element(n, 3))
                Select Case (myPullDownSelection1)
                    Case 1
                        GammaDUT = toComplex(DUT.Element(n, 8), DUT.Element(n, 9))
                        GammaStan = toComplex(Standard.Element(n, 8), Standard.Element(n, 9))
                    Case 2
                        GammaDUT = toComplex(DUT.Element(n, 8), DUT.Element(n, 9))
                    Case 3
                        GammaStan = toComplex(Standard.Element(n, 8), Standard.Element(n, 9))
                End Select

                ' Only columns 2 and 3 of the generator input are read, so a one-port input is
                ' enough.
                Dim GammaG As New Complex(Generator.Element(n, 2), Generator.Element(n, 3))

                Dim MagDUT As Double = Complex_Number_Class.modComplexFunctions.Abs(GammaDUT) 'does not actually matter for the efficiency calculation, just printed to cmd file
                Dim MagGammaG As Double = Complex_Number_Class.modComplexFunctions.Abs(GammaG) 'does not actually matter for the efficiency calculation, just printed to cmd file
                Dim MagGammaS As Double = Complex_Number_Class.modComplexFunctions.Abs(GammaStan)

                Dim CalEfficiency As Double = 0
                Dim DUTreadingP As Double = DUTreading.Element(n, 2)
                Dim StanreadingP As Double = Standardreading.Element(n, 2)
                Dim DUTwithStanreadingP As Double = DUTwithStanReading.Element(n, 2)
                Dim StanwithDUTreadingP As Double = StanwithDUTreading.Element(n, 2)
                ' A ".w1p" reading is turned into power as 10 × (re² + im²). For example, re 0.3
                ' and im 0.4 give 10 × 0.25 = 2.5. Each of the four readings is converted on its
                ' own, so wave and power inputs can be mixed.
                If DUTreading.DataType = ".w1p" Then DUTreadingP = 10 * (DUTreading.Element(n, 2) * DUTreading.Element(n, 2) + DUTreading.Element(n, 3) * DUTreading.Element(n, 3)) 'convert to power for calcs
                If Standardreading.DataType = ".w1p" Then StanreadingP = 10 * (Standardreading.Element(n, 2) * Standardreading.Element(n, 2) + Standardreading.Element(n, 3) * Standardreading.Element(n, 3)) 'convert to power for calcs
                If DUTwithStanReading.DataType = ".w1p" Then DUTwithStanreadingP = 10 * (DUTwithStanReading.Element(n, 2) * DUTwithStanReading.Element(n, 2) + DUTwithStanReading.Element(n, 3) * DUTwithStanReading.Element(n, 3)) 'convert to power for calcs
                If StanwithDUTreading.DataType = ".w1p" Then StanwithDUTreadingP = 10 * (StanwithDUTreading.Element(n, 2) * StanwithDUTreading.Element(n, 2) + StanwithDUTreading.Element(n, 3) * StanwithDUTreading.Element(n, 3)) 'convert to power for calcs
                ' With a calibration factor of 0.9 and |GammaStan| = 0.2, case 1 gives an
                ' efficiency of 0.9 / 0.96 = 0.9375. Any selection outside -1 to 1 leaves
                ' CalEfficiency at 0, so efficiency and calibration factor come out 0.
                Select Case myPullDownSelection2
                    Case -1, 0 'convert efficiency to calibration factor
                        CalEfficiency = Standarddata.Element(n, 2)
                    Case 1 'convert calibration factor to efficiency
                        CalEfficiency = Standarddata.Element(n, 2) / (1 - MagGammaS * MagGammaS)
                End Select
                ' Mismatch magnitudes |1 − GammaDUT·GammaG| and |1 − GammaStan·GammaG|; both are
                ' squared in the efficiency formula.
                Dim Ratio1 = Complex_Number_Class.modComplexFunctions.Abs(1 - GammaDUT * GammaG)
                Dim Ratio2 = Complex_Number_Class.modComplexFunctions.Abs(1 - GammaStan * GammaG)
                ' Efficiency = standard efficiency × (monitor with standard / standard reading) ×
                ' (DUT reading / monitor with DUT) × (1 − |GammaStan|²)/(1 − |GammaDUT|²) ×
                ' Ratio1²/Ratio2². With equal readings, GammaG = 0, standard efficiency 0.95,
                ' |GammaStan| = 0.1 and |GammaDUT| = 0.2, this gives 0.95 × 0.99 / 0.96 ≈ 0.9797.
                ' A zero reading in a denominator, or |GammaDUT| = 1, yields Infinity or NaN, not
                ' an exception.
                Dim DirectComparisonEfficiency As Double = CalEfficiency * (StanwithDUTreadingP / StanreadingP) * (DUTreadingP / DUTwithStanreadingP) * ((1 - MagGammaS * MagGammaS) / (1 - MagDUT * MagDUT)) * Ratio1 * Ratio1 / Ratio2 / Ratio2

                ' The same efficiency goes to the plain efficiency output and to column 2 of the
                ' combined output.
                outputs(0).Element(n, 2) = DirectComparisonEfficiency
                outputs(4).Element(n, 2) = DirectComparisonEfficiency

                outputs(2).Element(n, 2) = GammaDUT.Re
                outputs(2).Element(n, 3) = GammaDUT.Im

                ' Only S11 of the cascadable two-port is written here; its other entries keep the
                ' values set when it was created and initialized.
                outputs(3).Element(n, 2) = GammaDUT.Re
                outputs(3).Element(n, 3) = GammaDUT.Im

                outputs(4).Element(n, 6) = GammaDUT.Re
                outputs(4).Element(n, 7) = GammaDUT.Im

                ' Calibration factor = efficiency × (1 − |GammaDUT|²). Continuing the example,
                ' 0.9797 × 0.96 ≈ 0.9405.
                Dim CalFac As Double = DirectComparisonEfficiency * (1 - Complex_Number_Class.modComplexFunctions.Abs(GammaDUT) * Complex_Number_Class.modComplexFunctions.Abs(GammaDUT))

                outputs(1).Element(n, 2) = CalFac
                outputs(4).Element(n, 4) = CalFac
            Next
            ' Slot order matches GetOutputNames: Efficiency, CalFactor, Gamma, CascadableGamma,
            ' Eff_CF_Gamma.
            Return outputs
        End Function
    End Class

    <Serializable()> Partial Public Class Post_PowerDirectComparisonGammaG
        Implements System.ICloneable
        ''' <summary>
        ''' Deep copy through binary serialization, as in the other classes, with the stream rewound
        ''' before reading back.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            'see http://www.codeproject.com/Articles/3128/What-WinForms-C-Developers-Need-to-Know-about-Seri
            Dim mstream As New MemoryStream
            Dim binaryFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            binaryFormatter.Serialize(mstream, Me)
            mstream.Seek(0, SeekOrigin.Begin)
            Return binaryFormatter.Deserialize(mstream)
        End Function

        'See TimeFrequencyMapPostProcessor.vb for an example of how to define additional functions and text-boxes
        'to accept user input in case you would like to implement someting like that.
        Sub New()
            MyBase.New()
        End Sub
        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                ' 0 selects the first input, termination 1's wave parameters, as the source of the
                ' frequency list, matching the description text.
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
                Return ""
            End Get
        End Property

        Dim myTextBoxContents As String = ""
        ReadOnly Property getTextBoxDescription() As String
            Get
                Return ""
            End Get
        End Property
        WriteOnly Property setTextBoxContents() As String
            Set(ByVal Value As String)
                myTextBoxContents = Value
            End Set
        End Property

        ''' <summary>
        ''' All three pull-down lists return Nothing here, so these fields hold only what the host
        ''' passes, or -1 by default.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' Inputs come in pairs: index i (0 to 2) is a termination's measured wave parameters and
        ''' index i + 3 is that termination's known reflection coefficient.
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return {"Measured wave parameters for termination 1 (.w2p)", _
                        "Measured wave parameters for termination 2 (.w2p)", _
                        "Measured wave parameters for termination 3 (.w2p)", _
                        "Known reflection coefficient of termination 1 (.s1p, .model, .cascade)", _
                        "Known reflection coefficient of termination 2 (.s1p, .model, .cascade)", _
                        "Known reflection coefficient of termination 3 (.s1p, .model, .cascade)"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' Covers the measured wave-parameter inputs (.w2p and measurement files) and the
                ' known-reflection inputs (.s1p, model and cascade files, plus their archive
                ' forms).
                Return {".meas", ".meas_archive", ".w2p", ".s1p", ".model", ".model_archive", ".cascade", ".cascade_archive"}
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

        WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal Value As Integer())
                myPullDownSelection1 = Value(0)
                myPullDownSelection2 = Value(1)
                myPullDownSelection3 = Value(2)
            End Set
        End Property
        Public ReadOnly Property getDescription() As String()
            Get
                ' Eleven slots (0 to 10); indices 1, 3, 6 and 8 are left as Nothing between the
                ' filled entries.
                Dim description(10) As String
                description(0) = "This post processor determines the equivalent generator reflection coefficient (GammaG) from the direct calibration method. The output is an .s1p file."
                description(2) = "Ports 1 and 3 of a 3-port power splitter (or coupler) are connected to ports 1 and 2 of a VNA. The two-port wave parameters are then measured with three different terminations (e.g., a short, an open, and a load) on port 2 of the splitter. The equivalent generator reflection coefficient is then computed from the wave parameter measurements and the known reflection coefficients of the terminations."
                description(4) = "For more information, see the following publication."
                description(5) = "Juroshek, John R. ""A direct calibration method for measuring equivalent source mismatch."" Microwave Journal 40.10 (1997): 106-113."
                description(7) = "The default frequency list is determined from the first input to the postprocessor."
                description(9) = "Written by Sam Taylor."
                Return description
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                ' One .s1p result, matching the single name returned by GetOutputNames.
                Return ".s1p"
            End Get
        End Property
        Public ReadOnly Property getTitle() As String
            Get
                Return "Determine the equivalent generator reflection coefficient of a splitter from the direct calibration method. Also known as the equivalent source match, or GammaG"
            End Get
        End Property

        Public ReadOnly Property GetOutputNames As String() 'sets names for output which can be multiplied by another postprocessor
            Get
                Return {"\GammaG"}
            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return Nothing 'arbitrary size, null is OK. Measure_Electrical_Delay has element 0, LO_reflection has 0, LO_leakage has 0 & 1
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return Nothing 'arbitrary size, null is OK.
            End Get
        End Property

    End Class
End Module
