' Post-processor classes that turn measured wave or S-parameter matrices and scalar error
' parameters into result matrices for power-meter calibration.
' Post_PowerDirectComparison.getRealMatrix compares two measurements row by row and fills five
' matrices that share one frequency column: efficiency, delivered power and reflection
' coefficient. The two error classes expose fixed read-only properties that describe their inputs,
' choices and result type, plus write-only setters that store the caller's choices in private
' fields. getRealMatrix reads myPullDownSelection1, so setPullDownSelections must be called before
' it for any choice other than the default -1 to take effect. Each error class reads its inputs
' from MechValues by position, in the order given by its getNameList.
Option Explicit On

Imports System.Math
Imports Complex_Number_Class.modComplexFunctions
Imports Agilent.SA.Vsa
Imports alglib

Partial Public Module PostProcessorModule

#Region " Post_Processor classes "

#Region "Instrumentation errors"

    Partial Public Class Post_PowerDirectComparison
        Implements ICloneable
        ''' <summary>
        ''' Returns five matrices built from MechValues(0), whose columns 2-3 hold a complex value,
        ''' and MechValues(1), whose columns 2-3 and 4-5 hold two complex values; both are read with
        ''' the same row index, so they must have the same row count and frequency order.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim MeasS11, MeasS22 As Complex_Number_Class.RealMatrix
            MeasS11 = MechValues(0).getSParams(MechanismList1)
            MeasS22 = MechValues(1).getSParams(MechanismList1)

            ' Result(0) takes efficiency in column 2, Result(1) delivered power in column 2,
            ' Result(2) and Result(3) the reflection coefficient in columns 2-3, and Result(4)
            ' efficiency in column 2, delivered power in column 4 and reflection in columns 6-7.
            Dim Result() As Object = {New Complex_Number_Class.RealMatrix(MeasS11.NRows, 3, ".complex"), _
                             New Complex_Number_Class.RealMatrix(MeasS11.NRows, 3, ".complex"), _
                             New Complex_Number_Class.RealMatrix(MeasS11.NRows, 3, ".s1p"), _
                             New Complex_Number_Class.RealMatrix(MeasS11.NRows, 9, ".s2p"), _
                             New Complex_Number_Class.RealMatrix(MeasS11.NRows, 7, ".complex")}
            ' Prepares the .s2p matrix before its frequency column and S11 columns are written.
            Result(3).InitializeAsSParams()

            ' Every result takes its frequency column from MeasS11.
            Result(0).Vector(1) = MeasS11.Vector(1)
            Result(1).Vector(1) = MeasS11.Vector(1)
            Result(2).Vector(1) = MeasS11.Vector(1)
            Result(3).Vector(1) = MeasS11.Vector(1)
            Result(4).Vector(1) = MeasS11.Vector(1)

            For i = 1 To MeasS11.NRows

                ' Calculate power into power meter

                Dim PwrIn As Double = (MeasS11.Element(i, 2) * MeasS11.Element(i, 2) + _
                                        MeasS11.Element(i, 3) * MeasS11.Element(i, 3))

                ' For ".power" data, column 2 divided by 10 replaces the squared magnitude, so 5
                ' becomes 0.5, and column 3 is ignored.
                If MeasS11.DataType = ".power" Then PwrIn = MeasS11.Element(i, 2) / 10

                ' Calculate power into power meter relative to power on measurement

                Dim fromPwrMeter As Double = (MeasS22.Element(i, 2) * MeasS22.Element(i, 2) + _
                                        MeasS22.Element(i, 3) * MeasS22.Element(i, 3))

                ' Net power is |b|^2 - |c|^2, with b in columns 2-3 and c in columns 4-5; b = (1,
                ' 0) and c = (0.2, 0) give 1 - 0.04 = 0.96.
                fromPwrMeter = fromPwrMeter - _
                    (MeasS22.Element(i, 4) * MeasS22.Element(i, 4) + _
                    MeasS22.Element(i, 5) * MeasS22.Element(i, 5))

                ' Calculate power efficiency, which is the ratio of the two powers

                Dim PwrEff As Double = 1

                ' Only an exactly zero net power is caught: efficiency stays at 1 and FatalError
                ' is set, but the loop keeps filling the remaining rows.
                If (fromPwrMeter <> 0) Then
                    ' With PwrIn = 1.0 and net power 0.96, efficiency is about 1.0417.
                    PwrEff = PwrIn / fromPwrMeter
                Else
                    ' Column 1 of MeasS11 supplies the frequency quoted in the message, which is
                    ' always labelled GHz.
                    MechanismList1.ErrorReport = "Power input was zero at " & MeasS11.Element(i, 1).ToString & " GHz."
                    MechanismList1.FatalError = True
                End If

                Result(0)(i, 2) = PwrEff
                Result(4)(i, 2) = PwrEff

                ' Power efficiency is reported as mismatch of the measured input

                Dim S11pm As Complex_Number_Class.Complex = _
                     New Complex_Number_Class.Complex(MeasS22.Element(i, 4), _
                                                      MeasS22.Element(i, 5))

                ' The reflection coefficient is the complex ratio c / b; when net power is zero it
                ' stays as c, unscaled.
                If (fromPwrMeter <> 0) Then
                    ' With c = (0.2, 0) and b = (1, 0), S11pm = 0.2 + 0j.
                    S11pm = S11pm / toComplex(MeasS22.Element(i, 2), MeasS22.Element(i, 3))
                End If

                Result(2)(i, 2) = S11pm.Re
                Result(2)(i, 3) = S11pm.Im

                ' In the .s2p result only the S11 columns are written, so the other S-parameters
                ' keep whatever InitializeAsSParams set.
                Result(3)(i, 2) = S11pm.Re
                Result(3)(i, 3) = S11pm.Im
                Result(4)(i, 6) = S11pm.Re
                Result(4)(i, 7) = S11pm.Im

                ' The power delivered to the power meter is the power efficiency the (1-abs(S11pm)^2) 

                Dim PwrDeliv As Double = PwrEff * (1 - Complex_Number_Class.modComplexFunctions.Abs(S11pm) * Complex_Number_Class.modComplexFunctions.Abs(S11pm))

                ' Delivered power is efficiency times (1 - |S11pm|^2); continuing the example,
                ' 1.0417 * (1 - 0.04) is about 1.0000.
                Result(1)(i, 2) = PwrDeliv
                Result(4)(i, 4) = PwrDeliv

            Next

            Return Result

        End Function

    End Class

    ' This class has been replacec by Post_PowerMeterErrors (below)

    <Serializable()> _
    Public Class Post_PowerMeterErrors_old
        Implements System.ICloneable
        ''' <summary>
        ''' MemberwiseClone copies the three Integer selections and the String, so a clone keeps its
        ''' own settings when the original's setters are called later.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' -1 means no selection has been stored yet; getRealMatrix treats -1 and 0 alike and
        ''' leaves the S11 columns unfilled.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""

        ''' <summary>
        ''' These properties return constants, and the caller reads them to describe the processor.
        ''' </summary>
        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 1
            End Get
        End Property

        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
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
        ''' The position of each name is the MechValues index that getRealMatrix reads: 0
        ''' reflection, 1 measured wave, 2 through 11 the scalar error terms, 12 the efficiency
        ''' error.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return {"Power-meter reflection coefficient (.s1p, .s2p)", _
                        "Wave amplitude measured by power meter (.w1p, .w2p)", _
                        "Wave amplitude corresponding to power-meter full scale (.parameter)", _
                        "Wave amplitude corresponding to low-range full scale (.parameter)", _
                        "Wave amplitude corresponding to 3-dB compression point (.parameter)", _
                        "Percentage of compression corrected by meter (+/-0.2%, .parameter)", _
                        "Reference oscillator mismatch (+/-0.2%, .parameter)", _
                        "Reference oscillator power uncertainty (+/-0.6%, .parameter)", _
                        "Instrumentation errors, proportion of full scale (+/-0.5%, .parameter)", _
                        "Zero-set error, proportion of low-range full scale (+/-0.5%, .parameter)", _
                        "Zero carry over, proportion of full scale (+/-0.2%, .parameter)", _
                        "Unaccounted-for reference-oscillator calibration factor  (1, .parameter)", _
                        "Unaccounted-for calibration-factor or efficiency errors (1 +/-0.015, .parameter)"}
            End Get
        End Property

        ''' <summary>
        ''' File types accepted as inputs.
        ''' </summary>
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".w1p", ".w2p", ".complex", _
                        ".parameter", ".sumofparameters", ".s1p", ".s2p", ".model", ".cascade"}
            End Get
        End Property

        ''' <summary>
        ''' The index of the chosen entry becomes myPullDownSelection1: 1 copies MeasS11 columns
        ''' 2-3, 2 copies columns 8-9 of a nine-column .s2p, and 0 copies nothing.
        ''' </summary>
        ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Do not include power-meter match", _
                        "Include power-meter match in S11", _
                        "Include power-meter match in S22"}
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return {"Reserved for future linearity models"}
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Needs an array of at least three elements; a shorter array raises
        ''' IndexOutOfRangeException before all the fields are updated.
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
                Return {"This post processor assembles a power-meter reflection coefficient and " & _
                                       "adds power-meter instrument errors to an .s2p file. The instrumentation " & _
                                       "errors are reflected in the transmission terms of the result, which is intended for use " & _
                                       "in the calibration section of the VNA Uncertainty calculator.", Nothing, _
                        "Errors follow those in Agilent Application Note 1449-1 Part 3. Approximate values " & _
                                        "from this publication are included in parentheses.", Nothing, _
                        "The default frequency list is determined from the wave file measured by the power meter.", Nothing, _
                     "Written by Morgan Hale."}
            End Get
        End Property

        ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Dim MyTitle As String
                MyTitle = "Create file with power meter reflection coefficient and errors"
                Return MyTitle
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

        ''' <summary>
        ''' Builds one nine-column .s2p whose frequency comes from MeasS11, whose S11 columns
        ''' optionally hold the power-meter match, and whose column 4 (S21 real part in Touchstone
        ''' order) holds the amplitude error factor per frequency.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim MeasS11, MeasS22 As Complex_Number_Class.RealMatrix
            MeasS11 = MechValues(0).getSParams(MechanismList1)
            MeasS22 = MechValues(1).getSParams(MechanismList1)

            Dim S_PM As Complex_Number_Class.RealMatrix = New Complex_Number_Class.RealMatrix(MeasS11.NRows, 9, ".s2p")
            ' Prepares the matrix before any column is filled.
            S_PM.InitializeAsSParams()
            S_PM.Vector(1) = MeasS11.Vector(1)


            Select Case myPullDownSelection1
                Case 1
                    S_PM.Vector(2) = MeasS11.Vector(2)
                    S_PM.Vector(3) = MeasS11.Vector(3)
                Case 2
                    ' Choice 2 reads columns 8-9 (S22 in a two-port file), so any other column
                    ' count sets FatalError and returns early with only the frequency column
                    ' filled.
                    If (MeasS11.NCols <> 9) Then
                        MechanismList1.ErrorReport = "Number of columns in power-meter reflection coefficient should be zero."
                        MechanismList1.FatalError = True
                        Return ToArray(S_PM)
                    Else
                        S_PM.Vector(2) = MeasS11.Vector(8)
                        S_PM.Vector(3) = MeasS11.Vector(9)
                    End If
                Case -1

                Case 0

            End Select

            Dim Wfs, Wls, Wyf, Wms, Zycs, Zers, Ezc, Em, Ekc, Ec As Double

            ' Scalars come from MechValues 2 to 12, in getNameList order; each MechanismValue call
            ' is made once, outside the loop, so the same values apply to every frequency.
            Wfs = MechValues(2).MechanismValue(MechanismList1)
            Wls = MechValues(3).MechanismValue(MechanismList1)
            Wyf = MechValues(4).MechanismValue(MechanismList1)
            Wms = MechValues(5).MechanismValue(MechanismList1)
            Zycs = MechValues(6).MechanismValue(MechanismList1)
            Zers = MechValues(7).MechanismValue(MechanismList1)
            Ezc = MechValues(8).MechanismValue(MechanismList1)
            Em = MechValues(9).MechanismValue(MechanismList1)
            Ekc = MechValues(10).MechanismValue(MechanismList1)
            Ec = MechValues(11).MechanismValue(MechanismList1)
            Dim Epm As Double = MechValues(12).MechanismValue(MechanismList1)


            Dim WfsSqr, WlsSqr As Double

            ' Full-scale and low-range values are wave amplitudes, so squaring them puts the
            ' additive offsets on the same power scale as PwrIn.
            WfsSqr = Wfs * Wfs
            WlsSqr = Wls * Wls


            ' The loop counts MeasS11 rows but reads MeasS22, so the two inputs need matching row
            ' counts.
            For i = 1 To MeasS11.NRows

                ' Raw power is the squared magnitude of the measured wave in MeasS22 columns 2-3.
                Dim PwrIn = MeasS22.Element(i, 2) * MeasS22.Element(i, 2) + _
                            MeasS22.Element(i, 3) * MeasS22.Element(i, 3)

                Dim RawPwrIn As Double
                ' The unmodified power is kept so the final factor is a ratio that does not depend
                ' on absolute level.
                RawPwrIn = PwrIn

                ' A nonzero compression value only writes a warning into ErrorReport without
                ' setting FatalError, and it replaces that report again on every row.
                If (Wms <> 0) Then
                    MechanismList1.ErrorReport = "Warning: Linearity models not yet implemented. No uncertainty due to linearity added."
                End If
                ' The two reference-oscillator terms scale power: with raw power 1.0, Zycs = 0.002
                ' and Zers = 0.006 give 1.0 * 1.002 * 1.006 = 1.008012.
                PwrIn = PwrIn * (1.0 + Zycs)  'reference oscillator mismatch

                PwrIn = PwrIn * (1.0 + Zers)  'reference oscillator power uncertainty

                ' Power errors
                PwrIn += Ezc * WfsSqr      'instrumentation errors
                ' The zero-set term is scaled by low-range full scale, while the instrumentation
                ' and carry-over terms use full scale; Ezc = 0.005 with Wfs = 1 adds 0.005, giving
                ' 1.013012.
                PwrIn += Em * WlsSqr       'zero-set error
                PwrIn += Ekc * WfsSqr      'zero carry-over
                ' Ec divides and Epm multiplies; with both equal to 1, power is unchanged, and Ec
                ' = 0 would make it infinite.
                PwrIn /= Ec                'reference-oscillator calibration factor
                PwrIn *= Epm               'calibration-factor or efficiency errors

                ' The square root turns the power ratio back into an amplitude factor, so
                ' sqrt(1.013012 / 1.0) is about 1.00648; Abs keeps the root real if the corrected
                ' power turns negative, and a zero raw power yields NaN or infinity.
                S_PM.Element(i, 4) = Math.Sqrt(Math.Abs(PwrIn / RawPwrIn))

            Next

            Return ToArray(S_PM)

        End Function

    End Class

    <Serializable()> _
    Partial Public Class Post_PowerMeterErrors
        Implements System.ICloneable
        ''' <summary>
        ''' A BinaryFormatter round trip makes a deep copy of the whole serializable object graph,
        ''' which relies on the Serializable attribute on this class.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim ms As New System.IO.MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            bf.Serialize(ms, Me)
            ' The stream must be rewound to the start, or Deserialize would begin reading at the
            ' end of the data just written.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        ''' <summary>
        ''' Same defaults as above: -1 until setPullDownSelections stores the caller's choices.
        ''' </summary>
        Dim myPullDownSelection1 As Integer = -1
        Dim myPullDownSelection2 As Integer = -1
        Dim myPullDownSelection3 As Integer = -1
        Dim myTextBoxContents As String = ""

        ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property

        ReadOnly Property setFrequencyList() As Integer
            Get
                Return 1
            End Get
        End Property

        ReadOnly Property setTimeList() As Integer
            Get
                Return -1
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
        ''' Fourteen inputs, in MechValues order; index 1 also takes ".power" data, and index 13
        ''' adds the power-meter efficiency as a .complex file.
        ''' </summary>
        ReadOnly Property getNameList() As String()
            Get
                Return {"Power-meter reflection coefficient (.s1p, .s2p)", _
                        "Wave amplitude or power measured by power meter (.w1p, .w2p, .power)", _
                        "Power at power-meter full scale (mW, .parameter)", _
                        "Power at low-range full scale (mW, .parameter)", _
                        "Power at 3-dB compression point (mW, .parameter)", _
                        "Percentage of compression corrected by meter (+/-0.2%, .parameter)", _
                        "Reference oscillator mismatch (+/-0.2%, .parameter)", _
                        "Reference oscillator power uncertainty (+/-0.6%, .parameter)", _
                        "Instrumentation errors, proportion of full scale (+/-0.5%, .parameter)", _
                        "Zero-set error, proportion of low-range full scale (+/-0.5%, .parameter)", _
                        "Zero carry over, proportion of full scale (+/-0.2%, .parameter)", _
                        "Unaccounted-for reference-oscillator calibration factor  (1, .parameter)", _
                        "Unaccounted-for calibration-factor or efficiency errors (1 +/-0.015, .parameter)", _
                        "Power-meter efficency (.complex)"}
            End Get
        End Property

        ''' <summary>
        ''' Adds ".power" to the accepted input types so that measured power can be used in place of
        ''' a wave file.
        ''' </summary>
        ReadOnly Property SetFileExtensions() As String()
            Get
                Return {".meas", ".w1p", ".w2p", ".complex", _
                        ".parameter", ".sumofparameters", ".s1p", ".s2p", ".model", ".cascade", ".power"}
            End Get
        End Property

        ReadOnly Property getPullDownList1() As String()
            Get
                Return {"Do not include power-meter match", _
                        "Include power-meter match in S11", _
                        "Include power-meter match in S22"}
            End Get
        End Property

        ReadOnly Property getPullDownList2() As String()
            Get
                Return {"Reserved for future linearity models"}
            End Get
        End Property

        ReadOnly Property getPullDownList3() As String()
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' As above, the value must hold at least three elements.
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
                Return {"This post processor assembles a power-meter reflection coefficient and " & _
                                       "adds power-meter instrument errors to an .s2p file. The instrumentation " & _
                                       "errors are reflected in the transmission terms of the result, which is intended for use " & _
                                       "in the calibration section of the VNA Uncertainty calculator.", Nothing, _
                        "Errors follow those in Agilent Application Note 1449-1 Part 3. Approximate values " & _
                                        "from this publication are included in parentheses.", Nothing, _
                        "The default frequency list is determined from the wave file measured by the power meter.", Nothing, _
                     "Written by Morgan Hale."}
            End Get
        End Property

        ''' <summary>
        ''' The result is always a two-port file, so the error factor can sit in the transmission
        ''' columns.
        ''' </summary>
        ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        ReadOnly Property getTitle() As String
            Get
                Dim MyTitle As String
                MyTitle = "Create file with power meter reflection coefficient and errors"
                Return MyTitle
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

#End Region

End Module
