' Implements post-processing steps in three classes that a caller drives through the same members.
' Read-only properties supply titles, input labels, pull-down lists and file extensions, and
' write-only setters store the user's text and pull-down indices. getRealMatrix turns the resolved
' inputs into result matrices. Post_PDP_TemporalInput reduces a scaled time-domain trace to
' fifteen timing statistics, Post_AddUncertainties_Switch applies a 4-port calibration and switch
' terms to 2-port data, and Post_AddUncertainties lists the options for adding uncertainties.
' Pull-down indices must be set before getRealMatrix for a choice to take effect. Clone
' deep-copies an instance, stored selections included, through binary serialization.
Imports System.IO
Imports Agilent.SA.Vsa
Imports System.Math
Imports System.Linq
Partial Public Module PostProcessorModule

    Partial Public Class Post_PDP_TemporalInput
        Implements ICloneable

        ''' <summary>
        ''' This returns {scaled TDR, variables}. MechValues(0) supplies the data, and 1 to 5
        ''' supply the levels and scale read below.
        ''' </summary>
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
                     ByVal MultipleModelInput() As Object) As Object()
            ' Column 1 of TDR is treated as time and column 2 as the sample whose squared
            ' magnitude is used as power below. Column 2 is scaled in place, so the returned TDR
            ' carries the scaling as well.
            Dim TDR As Complex_Number_Class.RealMatrix = MechValues(0).getSParams(MechanismList1)
            ' MechValues(5) is a level in decibels, turned into an amplitude factor by 10^(x/20).
            ' For example, 6 dB gives about 2.0, which multiplies every power value by about 4.
            Dim cc As Double = 10 ^ (MechValues(5).MechanismValue(MechanismList1) / 20)
            For i = 1 To TDR.NRows
                TDR.Element(i, 2) = cc * TDR.Element(i, 2)
            Next i

            Dim TDRTime As New Complex_Number_Class.RealMatrix(TDR.NRows, 1, "")
            Dim TDRImp As New Complex_Number_Class.RealMatrix(TDR.NRows, 1, "")
            ' Time and sample columns are split into single-column matrices so that the loops
            ' below can index both as (i, 1).
            TDRTime.Vector(1) = TDR.Vector(1)
            TDRImp = TDR.Vector(2)

            Dim TDRI As New Complex_Number_Class.RealMatrix(TDRTime.NRows, 1, "")
            Dim TDRpower As New Complex_Number_Class.RealMatrix(TDRTime.NRows, 1, "")
            Dim TDRpowerThresh As New Complex_Number_Class.RealMatrix(TDRTime.NRows, 1, "")

            Dim tp1 As Double = 0.0#
            Dim t02 As Double = 0.0#
            Dim wt As Double = 0.0#
            Dim tm12 As Double = 0.0#
            Dim t01 As Double = 0.0#
            Dim kt0 As Integer = 0
            Dim tm As Double = 0.0#
            Dim flag33 As Boolean = True
            Dim tp01 As Double = 0.0#
            Dim tm22 As Double = 0.0#
            Dim kt2 As Integer = 0

            ' gain and trise use 10^(-|x|/10), so the sign of MechValues(1) and MechValues(2) is
            ' ignored, and 30 gives 0.001. gain is an absolute floor below which power counts as
            ' zero, and trise is the power level whose crossings set the fall-time window.
            Dim gain As Double = 10 ^ (-Math.Abs(MechValues(1).MechanismValue(MechanismList1)) / 10)
            Dim trise As Double = 10 ^ (-Math.Abs(MechValues(2).MechanismValue(MechanismList1)) / 10)

            ' These are the values left when the trace never crosses trise: row 4 then becomes 1.0
            ' minus the last time sample.
            Dim t01_2 As Double = TDRTime.Element(TDRTime.NRows, 1)
            Dim falltime As Double = 1.0#
            Dim falltime_flag As Boolean = False
            ' power_rel starts as a relative factor from MechValues(3). After the peak search it
            ' becomes maxpower times that factor, but never below gain. For example, maxpower 4
            ' with 10 dB gives 0.4.
            Dim power_rel As Double = 10 ^ (-Math.Abs(MechValues(3).MechanismValue(MechanismList1)) / 10)
            Dim maxpower As Double = 0.0#
            Dim tpeak As Double = 0.0#
            ' First pass: find the largest power, its time tpeak and its index kt0. The strict
            ' comparison keeps the first of equal maxima, and kt0 stays 0 only when every power is
            ' zero.
            For i As Integer = 1 To TDRTime.NRows
                Dim tempValue As Double = Complex_Number_Class.modComplexFunctions.Abs(TDRImp.Element(i, 1))
                Dim actualPowerValue As Double = tempValue * tempValue
                If maxpower < actualPowerValue Then
                    maxpower = actualPowerValue
                    tpeak = TDRTime.Element(i, 1)
                    kt0 = i
                End If
            Next i
            power_rel = maxpower * power_rel
            If power_rel < gain Then
                power_rel = gain
            End If
            ' Second pass builds the trace floored at gain (TDRpower), the trace also cut at
            ' power_rel (TDRpowerThresh) and the running energy TDRI. It also accumulates the
            ' weighted sums for the centroid, finds the trise crossings and follows the first peak
            ' above power_rel.
            For i As Integer = 1 To TDRTime.NRows
                Dim tempValue As Double = Complex_Number_Class.modComplexFunctions.Abs(TDRImp.Element(i, 1))
                Dim actualPowerValue As Double = tempValue * tempValue
                Dim valuePower As Double = actualPowerValue
                If actualPowerValue < gain Then
                    valuePower = 0
                End If
                TDRpower.Element(i, 1) = valuePower
                Dim valuePowerThr As Double = valuePower
                If valuePowerThr < power_rel Then
                    valuePowerThr = 0.0#
                End If
                TDRpowerThresh.Element(i, 1) = valuePowerThr
                ' tm12 holds the previous sample's unfloored power, so a zero or negative product
                ' of differences from trise means trise lies between the two samples. The crossing
                ' time is interpolated linearly, or taken as the midpoint when both powers are
                ' equal. For example, powers 0.2 and 0.6 at times 1 and 2 with trise 0.3 give
                ' 1.25.
                If i > 1 AndAlso (tm12 - trise) * (actualPowerValue - trise) <= 0 Then
                    falltime = (TDRTime.Element(i - 1, 1) + TDRTime.Element(i, 1)) / 2
                    If actualPowerValue <> tm12 Then
                        falltime = TDRTime.Element(i - 1, 1) + (trise - tm12) * (TDRTime.Element(i, 1) - TDRTime.Element(i - 1, 1)) / (actualPowerValue - tm12)
                    End If

                    ' Only the first crossing is kept in t01_2, while falltime is overwritten at
                    ' every crossing, so row 4 spans the first crossing to the last.
                    If Not falltime_flag Then
                        t01_2 = falltime

                    End If
                    falltime_flag = True
                End If
                ' TDRI is the cumulative sum of the floored power, so its last element is the
                ' total energy used for the percentile times below.
                If i = 1 Then
                    TDRI.Element(i, 1) = valuePower
                Else
                    TDRI.Element(i, 1) = TDRI.Element(i - 1, 1) + valuePower

                End If
                t02 += valuePower
                ' Only samples at or above power_rel weight the centroid tp1 and its normalizer
                ' wt.
                tp1 += valuePowerThr * TDRTime.Element(i, 1)
                wt += valuePowerThr
                ' flag33 tracks the first peak above power_rel. tm and kt2 follow the power while
                ' it rises or stays level, and tracking stops at the first drop, whether that drop
                ' stays above power_rel or falls below it. With powers 0.5, 0.8 and 0.7 above a
                ' 0.4 level, tm stops at the 0.8 sample.
                If flag33 Then
                    If actualPowerValue >= power_rel Then
                        If tm22 <= actualPowerValue Then
                            tm22 = actualPowerValue
                            tm = TDRTime.Element(i, 1)
                            kt2 = i
                        Else
                            flag33 = False
                        End If
                    Else
                        If tm22 > 0 Then
                            flag33 = False
                        End If
                    End If
                End If
                tm12 = actualPowerValue
            Next i
            ' tp1 becomes the power-weighted mean time of the thresholded trace. When no sample
            ' reaches power_rel, wt and the sum are both zero and Double division yields NaN.
            tp1 /= wt
            Dim tfallmax As Double = 0
            ' Each crossing of power_rel between neighbouring floored samples adds 0.5, so one
            ' pulse that rises above the level and falls back gives 1.0. A sample exactly at the
            ' level counts once for each of the two intervals it touches.
            For i As Integer = 1 To TDRTime.NRows - 1
                If (TDRpower.Element(i, 1) - power_rel) * (TDRpower.Element(i + 1, 1) - power_rel) <= 0 Then
                    tfallmax += 0.5
                End If

            Next i
            Dim tt0 As Double
            tt0 = MechValues(4).MechanismValue(MechanismList1)
            ' MechValues(4) is read here as a fraction, and anything outside [0.5, 1) falls back
            ' to 0.9.
            If tt0 < 0.5 Or tt0 >= 1 Then
                tt0 = 0.9
            End If
            ' The excluded energy is split evenly between both tails: tt0 of 0.9 gives levels of
            ' 0.05 and 0.95 of the total.
            Dim tt02 As Double = (1 - tt0) / 2
            Dim tt022 As Double = 1 - tt02
            Dim kt12 As Integer = 0
            Dim kt22 As Integer = 0
            ' The loop keeps the last interval where TDRI passes each level. Because TDRI never
            ' decreases, that is normally the single crossing. A total energy of zero matches
            ' every interval and leaves both indices at NRows - 1.
            For i As Integer = 1 To TDRTime.NRows - 1
                If (TDRI.Element(i, 1) - tt02 * TDRI.Element(TDRTime.NRows, 1)) * (TDRI.Element(i + 1, 1) - tt02 * TDRI.Element(TDRTime.NRows, 1)) <= 0 Then
                    kt12 = i
                End If
                If (TDRI.Element(i, 1) - tt022 * TDRI.Element(TDRTime.NRows, 1)) * (TDRI.Element(i + 1, 1) - tt022 * TDRI.Element(TDRTime.NRows, 1)) <= 0 Then
                    kt22 = i
                End If
            Next i
            Dim tp12 As Double = 0
            Dim tp22 As Double = 0
            ' Both percentile times are interpolated only when both levels were found; otherwise
            ' tp12 and tp22 stay 0 and row 3 is 0. An index of 1 is moved to 2, so that
            ' interpolation uses samples 2 and 3 instead.
            If kt12 > 0 And kt22 > 0 Then
                If kt12 = 1 Then
                    kt12 = 2
                End If
                ' Same linear interpolation as for trise, applied to the running energy. For
                ' example, TDRI values 1 and 3 at times 4 and 5 with a target of 2 give 4.5.
                tp12 = (TDRTime.Element(kt12 + 1, 1) + TDRTime.Element(kt12, 1)) / 2
                If TDRI.Element(kt12 + 1, 1) <> TDRI.Element(kt12, 1) Then
                    tp12 = TDRTime.Element(kt12, 1) + (tt02 * TDRI.Element(TDRTime.NRows, 1) - TDRI.Element(kt12, 1)) * (TDRTime.Element(kt12 + 1, 1) - TDRTime.Element(kt12, 1)) / (TDRI.Element(kt12 + 1, 1) - TDRI.Element(kt12, 1))
                End If

                tp22 = (TDRTime.Element(kt22 + 1, 1) + TDRTime.Element(kt22, 1)) / 2

                If TDRI.Element(kt22 + 1, 1) <> TDRI.Element(kt22, 1) Then
                    tp22 = TDRTime.Element(kt22, 1) + (tt022 * TDRI.Element(TDRTime.NRows, 1) - TDRI.Element(kt22, 1)) * (TDRTime.Element(kt22 + 1, 1) - TDRTime.Element(kt22, 1)) / (TDRI.Element(kt22 + 1, 1) - TDRI.Element(kt22, 1))
                End If

            End If
            Dim tau2 As Double = 0.0#
            ' tau2 is the RMS width about tp1, using the same weights as the centroid, so it
            ' shares the zero-wt case.
            For i As Integer = 1 To TDRTime.NRows
                tau2 += TDRpowerThresh.Element(i, 1) * (TDRTime.Element(i, 1) - tp1) ^ 2
            Next i
            tau2 = Math.Sqrt(tau2 / wt)
            ' Fifteen rows of {index, value}: 1 is centroid minus first peak, 2 is RMS width, 3 is
            ' energy-percentile width, 4 is the trise crossing span and 5 is the half-count of
            ' power_rel crossings. Rows 6 and 7 are fixed at zero. Rows 8 and 9 hold the centroid
            ' and the first-peak time, and rows 10 and 11 the centroid offset and the time of the
            ' global maximum. Rows 12 to 15 hold the same pairs using PeakCenter refinements.
            Dim variables As New Complex_Number_Class.RealMatrix(15, 2, ".variables")

            variables.Element(1, 1) = 1
            variables.Element(1, 2) = tp1 - tm
            variables.Element(2, 1) = 2
            variables.Element(2, 2) = tau2
            variables.Element(3, 1) = 3
            variables.Element(3, 2) = tp22 - tp12
            variables.Element(4, 1) = 4
            variables.Element(4, 2) = falltime - t01_2
            variables.Element(5, 1) = 5
            variables.Element(5, 2) = tfallmax
            variables.Element(6, 1) = 6
            variables.Element(6, 2) = 0.0#
            variables.Element(7, 1) = 7
            variables.Element(7, 2) = 0.0#
            variables.Element(8, 1) = 8
            variables.Element(8, 2) = tp1
            variables.Element(9, 1) = 9
            variables.Element(9, 2) = tm
            variables.Element(10, 1) = 10
            variables.Element(10, 2) = (tp1 - tpeak)
            variables.Element(11, 1) = 11
            variables.Element(11, 2) = (tpeak)
            ' PeakCenter receives TDRpower, which is floored at gain but not cut at power_rel.
            ' When no peak index was found, the refined time stays 0.
            If kt2 > 0 Then
                t01 = PeakCenter(kt2, TDRTime, TDRpower)
            End If
            If kt0 > 0 Then
                tp01 = PeakCenter(kt0, TDRTime, TDRpower)
            End If
            variables.Element(12, 1) = 12
            variables.Element(12, 2) = (tp1 - t01)
            variables.Element(13, 1) = 13
            variables.Element(13, 2) = (t01)
            variables.Element(14, 1) = 14
            variables.Element(14, 2) = (tp1 - tp01)
            variables.Element(15, 1) = 15
            variables.Element(15, 2) = (tp01)
            Return New Object() {TDR, variables}


        End Function
        ''' <summary>
        ''' Refines a peak time from the samples around PeakIndex whose power exceeds 30% of the
        ''' peak value. The search expands outward and includes the first sample on each side at or
        ''' below that ratio. Slices of fewer than six samples return the sample time unchanged.
        ''' Longer slices average two findtrImp_wls2 results taken with direction arguments -1 and
        ''' 1.
        ''' </summary>
        Private Function PeakCenter(ByVal PeakIndex As Integer, ByRef Times As Complex_Number_Class.RealMatrix, ByRef PowerThreshed As Complex_Number_Class.RealMatrix) As Double
            'the most efficient method would be to double index on peak detection and
            'helecoda detection....but that is too slow
            Dim firstIndex = PeakIndex
            Dim lastIndex = PeakIndex
            ' When the peak sample was floored to zero, every ratio is 0/0, which is NaN. Both
            ' loops then stop at once, and the one-sample slice returns the peak time.
            Dim PeakValue = PowerThreshed.Element(PeakIndex, 1)
            ' And evaluates both operands, which stays in range here because firstIndex never
            ' drops below 1 and lastIndex never exceeds NRows.
            Do While firstIndex > 1 And PowerThreshed.Element(firstIndex, 1) / PeakValue > 0.3
                firstIndex -= 1
            Loop
            Do While lastIndex < PowerThreshed.NRows And PowerThreshed.Element(lastIndex, 1) / PeakValue > 0.3
                lastIndex += 1
            Loop
            Dim newTimes As New Complex_Number_Class.RealMatrix(1 + lastIndex - firstIndex, 1, "")
            Dim newPowerThreshed As New Complex_Number_Class.RealMatrix(1 + lastIndex - firstIndex, 1, "")
            For i As Integer = 1 To newTimes.NRows
                ' newTimes receives the power samples and newPowerThreshed the times.
                ' findtrImp_wls2 below is therefore given the times first and the powers second.
                newTimes.Element(i, 1) = PowerThreshed.Element(firstIndex - 1 + i, 1)
                newPowerThreshed.Element(i, 1) = Times.Element(firstIndex - 1 + i, 1)
            Next i
            ' CType rounds half to even: 6 samples give 1.5, which becomes 2; 10 samples give 2.5,
            ' which also becomes 2; 5 samples give 1.25, which becomes 1. An NPoints of 2 sets
            ' Offset to 1.
            Dim NPoints = CType((newTimes.NRows) / 4, Integer)
            Dim Offset As Integer = 0
            If NPoints < 3 Then
                Offset = 1
            End If
            If NPoints < 2 Then
                Return Times.Element(PeakIndex, 1)
            Else

                Dim I1 As Double = PostProcessorModule.findtrImp_wls2(newPowerThreshed, newTimes, 0.5, NPoints, -1, Offset, 0, False)
                Dim I2 As Double = PostProcessorModule.findtrImp_wls2(newPowerThreshed, newTimes, 0.5, NPoints, 1, Offset, 0, False)
                Return 0.5 * (I1 + I2)
            End If
        End Function
    End Class
    ''' <summary>
    ''' Corrects uncalibrated 2-port scattering parameters with a 4-port calibration matrix and
    ''' switch terms, using the same property contract as the other post processors.
    ''' </summary>
    <System.Serializable()> Public Class Post_AddUncertainties_Switch
        Implements ICloneable
        ''' <summary>
        ''' Pull-down indices stay -1 until setPullDownSelections runs. myMeasExt is the extension
        ''' given to the corrected output matrix.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myMeasExt As String = ""
        ''' <summary>
        ''' Deep copy by a binary round-trip through memory. Every field must be serializable, and
        ''' the copy keeps the stored pull-down indices and text.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim ms As New MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            bf.Serialize(ms, Me)
            ms.Seek(0, SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return -2
            End Get
        End Property
        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property


        ''' <summary>
        ''' Labels the list whose entries arrive as MultipleModelInput; getRealMatrix corrects only
        ''' MultipleModelInput(0).
        ''' </summary>
        Public ReadOnly Property getMultipleMeasurements() As String
            Get
                Return "Measurements to be corrected (.s2p)"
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
        ''' One False per pull-down list, three in all.
        ''' </summary>
        Public ReadOnly Property getResetOnPullDownSelect() As Boolean()
            Get
                Return New Boolean() {False, False, False}
            End Get
        End Property
        ''' <summary>
        ''' The order matches getRealMatrix, which reads the calibration from MechValues(0) and the
        ''' switch terms from MechValues(1).
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Return New String() {"Calibration matrix scattering-parameter (.s4p)", "Switch terms (.switch)"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".meas", ".switch", ".s2p", ".s4p"}
            End Get
        End Property
        ''' <summary>
        ''' Index 0 of this list is the only choice that passes True to Calibrate in getRealMatrix.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Two-Tier Interior Crosstalk Calibration Model", "Conventional Calibration Model"}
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
        ''' The array must hold at least three entries. A shorter one throws
        ''' IndexOutOfRangeException, and the fields before the failing index keep their new values.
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
                Return New String() {"This post processor corrects uncorrected 2-port scattering-parameter data that must be corrected with switch terms. Corrected measurements may have been calibrated by conventional calibration software packages that do not support uncertainty estimates. The uncertainties are taken from the solution.meas file containing the .s4p scattering-parameter matrix defining the VNA calibration and its uncertainties. The corrected data files to which the uncertainties are added are put in the lower box.", Nothing, _
                                             "The uncertainties are captured as the difference between a set of perturbed calibrations and the nominal calibration. The solution.meas file may be created with a single run of the VNA Uncertainty Calculator, or by combining a set of second-tier calibrations generated in combine with the ""Run>Estimate error in single measurement"" option set. The uncertainties are usually valid only for a particular calibration approach and setup that has already been modeled in the uncertainty framework. See the help file for more information. " & _
                                             "The default frequency list is determined from the data to be corrected in the lower input box of this post processor.", Nothing, _
                                             "Written by Jordan Avery."}
            End Get
        End Property
        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".s2p"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Correct uncalibrated scattering-parameter data"
            End Get
        End Property
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return New Integer() {-1}
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return New String() {""}
            End Get
        End Property
        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As Complex_Number_Class.MechanismList, _
                     ByVal MultipleModelInput() As Object) As Object()
            Dim Cal As Complex_Number_Class.RealMatrix = MechValues(0).getSParams(MechanismList1)
            Dim switch As Complex_Number_Class.RealMatrix = MechValues(1).getSParams(MechanismList1)
            Dim DUT As Complex_Number_Class.RealMatrix = MultipleModelInput(0).getSParams(MechanismList1)
            Dim NCols As Integer = Cal.NCols
            Dim NColsOut As Integer = DUT.NCols
            Dim MeasureUncal As Complex_Number_Class.RealMatrix
            Dim TheMechs As Complex_Number_Class.MechanismList
            Dim Measure1 As Complex_Number_Class.RealMatrix
            Dim freqout As Complex_Number_Class.RealMatrix
            ' Port-count failures are reported through FatalError and ErrorReport on
            ' MechanismList1, and the DUT data is returned uncorrected, so the caller still
            ' receives a matrix.
            If Cal.NPorts <> 4 Then
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "The calibration matrix was not a 4-port scattering-parameter matrix"
                Return PostProcessorModule.ToArray(DUT)
            ElseIf DUT.NPorts <> 2 Then
                MechanismList1.FatalError = True
                MechanismList1.ErrorReport = "The corrected data was not a 2-port scattering-parameter matrix"
                Return PostProcessorModule.ToArray(DUT)
            End If
            Measure1 = Cal.Vector(1)
            ' MeasureUncal is sized from the calibration's row count and column count, given the
            ' .s4p extension, and filled from Cal.
            MeasureUncal = New Complex_Number_Class.RealMatrix(Measure1.NRows, NCols, ".s4p")
            MeasureUncal.Fill(Cal)
            ' When the first row starts with zero, the rest of that row is cleared and columns 6,
            ' 16, 18 and 28 are set to 1; later rows keep their filled values. This step needs at
            ' least 28 columns.
            If MeasureUncal.Element(1, 1) = 0.0# Then
                For J As Integer = 2 To MeasureUncal.NCols
                    MeasureUncal.Element(1, J) = 0.0#
                Next J
                MeasureUncal.Element(1, 6) = 1.0#
                MeasureUncal.Element(1, 18) = 1.0#
                MeasureUncal.Element(1, 16) = 1.0#
                MeasureUncal.Element(1, 28) = 1.0#
            End If
            ' The new MechanismList reuses the caller's frequency list; all its other arguments
            ' are fixed values.
            TheMechs = New Complex_Number_Class.MechanismList( _
                MechanismList1.FrequencyList, 6.95, -0.01, False, "", 0, False, 0#, False, 0#, 0#, 0#, 5, 0.001)
            ' PreSolution and SwitchTerms are both assigned before TheMechs is passed to
            ' Calibrate.
            TheMechs.PreSolution = MeasureUncal
            TheMechs.SwitchTerms = switch
            Measure1 = DUT.Vector(1)
            freqout = New Complex_Number_Class.RealMatrix(Measure1.NRows, NColsOut, myMeasExt)
            freqout.Fill(DUT)
            ' The Boolean is True only when pull-down 1 is at index 0, the two-tier interior
            ' crosstalk model. The default -1, left when no selections were set, gives False.
            freqout.Calibrate(TheMechs, myPullDownSelection1 = 0)
            Return PostProcessorModule.ToArray(freqout)

        End Function
    End Class
    <System.Serializable()> Partial Public Class Post_AddUncertainties
        Implements ICloneable
        ''' <summary>
        ''' The three pull-down indices start at -1 until setPullDownSelections stores the user's
        ''' choices.
        ''' </summary>
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""
        Private myMeasExt As String = ""
        ''' <summary>
        ''' Starts as a 1-by-1 matrix. Clone serializes it along with the rest of the object, so a
        ''' clone holds its own copy.
        ''' </summary>
        Private myUnpreturbedCalibration As New Complex_Number_Class.RealMatrix(1, 1, "")
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim ms As New MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            bf.Serialize(ms, Me)
            ms.Seek(0, SeekOrigin.Begin)
            Return bf.Deserialize(ms)
        End Function

        Public ReadOnly Property getAllMultipleMeasurementsAtOnce() As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property setFrequencyList() As Integer
            Get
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
                Return "Measurements to be corrected"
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
        Public ReadOnly Property getNameList() As String()
            Get
                Return New String() {"Calibration matrix scattering-parameter (.meas)"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions() As String()
            Get
                ' extensions(10) declares eleven slots, 0 to 10. The loop fills slots 3 to 10 in
                ' pairs: for i = 2, slot 5 gets .s2p and slot 6 gets .w2p, so each port count's .s
                ' and .w forms sit side by side.
                Dim extensions(10) As String
                extensions(0) = ".meas"
                extensions(1) = ".s6p"
                extensions(2) = ".s8p"
                For i As Integer = 1 To 4
                    extensions(2 * i + 1) = ".s" & i.ToString & "p"
                    extensions(2 * i + 2) = ".w" & i.ToString & "p"
                Next i
                Return extensions
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Return New String() {"Two-Tier Interior Crosstalk Calibration Model", "Conventional Calibration Model"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList2() As String()
            Get
                Return New String() {"Add uncertainties to calibrated data", "Correct uncalibrated data and add uncertainties", "Uncorrect calibrated data and add uncertainties", "Add uncertainties to uncalibrated data", "Do not correct or add uncertainties"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList3() As String()
            Get
                Return New String() {"Don't normalize phase of .wnp fundamentals to zero", "Normalize phase of .wnp fundamentals to zero", "Convert .wnp files to .snp files"}
            End Get
        End Property
        ''' <summary>
        ''' Stores the indices chosen in the three lists above, in list order, and needs at least
        ''' three entries like the switch variant.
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
                Return New String() {"This post processor adds uncertainties to corrected or uncorrected data. Corrected measurements may have been calibrated by conventional calibration software packages that do not support uncertainty estimates. The uncertainties are taken from the solution.meas file containing the scattering-parameter matrix defining the VNA calibration and its uncertainties. The corrected data files to which the uncertainties are added are put in the lower box.", Nothing, _
                                              "The uncertainties are captured as the difference between a set of perturbed calibrations and the nominal calibration. The solution.meas file may be created with a single run of the VNA Uncertainty Calculator, or by combining a set of second-tier calibrations generated in combine with the ""Run>Estimate error in single measurement"" option set. The uncertainties are usually valid only for a particular calibration approach and setup that has already been modeled in the uncertainty framework. See the help file for more information. " & _
                                              "The default frequency list is determined from the data to be corrected in the lower input box of this post processor.", Nothing, _
                                              "Written by Jordan Avery."}
            End Get
        End Property
        ''' <summary>
        ''' The switch variant always returns .s2p, but here the extension is whatever myMeasExt
        ''' holds, which starts empty.
        ''' </summary>
        Public ReadOnly Property getResultExtension() As String
            Get
                Return myMeasExt
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Correct or add uncertainties to calibrated data"
            End Get
        End Property
        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return New Integer() {-1}
            End Get
        End Property
        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return New String() {""}
            End Get
        End Property

    End Class
End Module
