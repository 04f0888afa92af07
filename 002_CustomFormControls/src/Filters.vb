Imports Complex_Number_Class
Imports System.Math
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Partial Public Module PostProcessorModule

#Region "Data Structures"
Partial Public Class Post_PDP : Implements ICloneable
#Region "PDP Calculations"

        '*************************************************************************************************************
        '*************************************************************************************************************
        '*************************************************************************************************************
        ' Calculations for a PDPamplitude - average with and without threshold, RMS with and without threshold
        Private Function PDP_Calculations(ByRef MechanismList1 As MechanismList, ByRef Frequencies As RealMatrix, ByRef Times As RealMatrix, ByRef MechValues() As Object, _
                ByRef CBB As ComplexMatrix, ByVal N As Integer, ByVal Filter2Avg As Double, ByVal FilterAvg As Double, ByVal BWareascale As Double, ByVal AverageGroupDelay As Double, ByRef GroupDelay As RealMatrix, ByVal PathLoss As Double) As Object()
            ' Calculate the PDP by IDFT of the calibrated response.
            ' Throughout this calculation we assume that the frequency response is sampled on an evenly spaced grid.
            ' Set up the outputs
            Dim PDPabs As New RealMatrix(MechanismList1.TimeList.NRows, 3, ".waveform")
            Dim IntData As New RealMatrix(MechanismList1.TimeList.NRows, 1, "")
            Dim CDF As New RealMatrix(MechanismList1.TimeList.NRows, 3, ".waveform")
            Dim HPA As New RealMatrix(MechanismList1.TimeList.NRows, 3, ".waveform")

            ' Only the first two rows set the step, and Frequencies is taken in GHz; a 0.001 GHz
            ' spacing gives 1e6 Hz.
            Dim BW As Double = (Frequencies.Element(2, 1) - Frequencies.Element(1, 1)) * 1000000000
            ' Times is in ns, so a 0.5 ns step gives 5e-10 s.
            Dim dt As Double = (Times.Element(2, 1) - Times.Element(1, 1)) * 1.0E-09
            ' For example, Filter2Avg=4, N=100, BW=1e6 and FilterAvg=2 give Sqrt(4/1e8)/2 = 1e-4,
            ' and column 2 of CDF is divided by this value.
            Dim PathLossAmplitude As Double = Sqrt(Filter2Avg / (N * BW)) / FilterAvg
            'Internal storage for the thresholded arrays
            Dim Energy As New RealMatrix(MechanismList1.TimeList.NRows, 1, "")
            Dim HPAEnergy As New RealMatrix(MechanismList1.TimeList.NRows, 1, "")
            ' BWareascale to assume finite 'bandwidth sinc' for rectangular window  (set = 1 for no scaling)

            ' Assume that BW is only limited in the frequency domain by the rectangular window 1/BW

            ' Initializations
            Dim AvgTime As Double = 0
            Dim PowerIntegralDelay As Double = 0
            Dim AvgTime2 As Double = 0
            Dim PeakCenter1 As Double = 0
            Dim PeakCenterFit1 As Double = 0
            Dim PeakIndexfirst As Integer = 0
            Dim Wf1 As Double = 0
            Dim SearchFirstPeak As Boolean = True
            Dim PeakCenter2 As Double = 0
            Dim PeakCenterFit2 As Double = 0
            Dim PeakIndexlast As Integer = 0

            Dim threshedf As Double
            Dim OffsetFromPrinLopePower As Double
            Dim OffsetToFirstPeak As Double
            Dim PrinLopeSteppedArrivalTime As Double
            Dim TimeSplitter As Boolean

            'Primary Lope Check
            threshedf = 10 ^ (-Abs(MechValues(1).MechanismValue(MechanismList1)) / 10)
            OffsetFromPrinLopePower = 10 ^ (-Abs(MechValues(2).MechanismValue(MechanismList1)) / 10)
            ' This starts at the last time so that a profile with no crossing still gives row 4 a
            ' value, namely 1 minus this time.
            OffsetToFirstPeak = Times.Element(Times.NRows, 1)
            'Keeps us from going above the times array
            PrinLopeSteppedArrivalTime = 1
            TimeSplitter = False

            Dim Threshold As Double = 10 ^ (-Abs(MechValues(3).MechanismValue(MechanismList1)) / 10)
            Dim PeakMags As Double = 0
            Dim PeakMags2 As Double = 0

            ' The first pass finds the highest power. The strict < keeps the earliest of equal
            ' maxima, and PeakIndexlast stays 0 if every sample is zero.
            For itime As Integer = 1 To Times.NRows
                Dim PeakMagsn As Double = modComplexFunctions.Abs(CBB.Element(itime, 1))
                Dim PeakMagsnStart As Double = PeakMagsn * PeakMagsn
                If PeakMags < PeakMagsnStart Then
                    PeakMags = PeakMagsnStart
                    PeakCenter2 = Times.Element(itime, 1)
                    PeakIndexlast = itime
                End If
            Next
            'picks the higher of the relative threshold and the noise threshold
            Threshold = PeakMags * Threshold
            If Threshold < threshedf Then
                Threshold = threshedf
            End If
            'Generation of Thresheld Arrays based upon these values 
            For itime As Integer = 1 To Times.NRows
                Dim MagHolder As Double = modComplexFunctions.Abs(CBB.Element(itime, 1))
                Dim MagHolder2 As Double = MagHolder * MagHolder
                Dim NoiseThreshed As Double = MagHolder2
                If MagHolder2 < threshedf Then
                    NoiseThreshed = 0
                End If
                Energy.Element(itime, 1) = NoiseThreshed

                ' HPAEnergy starts from the noise-thresholded value, so a sample zeroed by the
                ' noise floor stays zero here as well.
                Dim PowerThreshed As Double = NoiseThreshed
                If PowerThreshed < Threshold Then
                    PowerThreshed = 0
                End If
                HPAEnergy.Element(itime, 1) = PowerThreshed

                'Will reset Primary Lope Crossing each time
                If itime > 1 Then
                    ' A product of zero or less means the previous power (PeakMags2, set at the
                    ' bottom of the loop) and the current power straddle or touch the level. Every
                    ' crossing overwrites PrinLopeSteppedArrivalTime, but TimeSplitter keeps
                    ' OffsetToFirstPeak at the first one, so row 4 is last crossing minus first
                    ' crossing.
                    If (PeakMags2 - OffsetFromPrinLopePower) * (MagHolder2 - OffsetFromPrinLopePower) <= 0 Then
                        ' The midpoint is kept only when both samples are equal, which avoids the
                        ' zero divisor below.
                        PrinLopeSteppedArrivalTime = (Times.Element(itime - 1, 1) + Times.Element(itime, 1)) / 2
                        If MagHolder2 <> PeakMags2 Then
                            ' Linear interpolation of the crossing time. For example, with 0.002
                            ' at 10 ns, 0.0005 at 11 ns and a level of 0.001: 10 +
                            ' (-0.001)(1)/(-0.0015) = 10.667 ns.
                            PrinLopeSteppedArrivalTime = Times.Element(itime - 1, 1) + (OffsetFromPrinLopePower - PeakMags2) * (Times.Element(itime, 1) - Times.Element(itime - 1, 1)) / (MagHolder2 - PeakMags2)
                        End If
                        If Not TimeSplitter Then
                            OffsetToFirstPeak = PrinLopeSteppedArrivalTime
                        End If
                        TimeSplitter = True
                    End If
                End If
                'End of Primary Lope Determination

                PDPabs.Element(itime, 1) = Times.Element(itime, 1)
                PDPabs.Element(itime, 2) = MagHolder
                CDF.Element(itime, 1) = Times.Element(itime, 1)
                CDF.Element(itime, 2) = MagHolder / PathLossAmplitude
                HPA.Element(itime, 1) = Times.Element(itime, 1)
                ' This must use the CDF value before the BWareascale division on the next
                ' statement; swapping the order would scale HPA too.
                HPA.Element(itime, 2) = CDF.Element(itime, 2) * Sqrt(((Times.Element(2, 1) - Times.Element(1, 1)) * 1.0E-09))
                ' note Sqrt of time delta in ns, since CDF has been scaled by 1/BW.
                CDF.Element(itime, 2) = CDF.Element(itime, 2) / Sqrt(BWareascale)
                ' note dividing by Sqrt(BWareascale).
                If itime = 1 Then
                    ' IntData is the running sum of noise-thresholded power. Its last row is the
                    ' total that the delay window is measured against.
                    IntData.Element(itime, 1) = NoiseThreshed
                Else
                    IntData.Element(itime, 1) = IntData.Element(itime - 1, 1) + NoiseThreshed
                End If
                PowerIntegralDelay += NoiseThreshed
                AvgTime = AvgTime + PowerThreshed * Times.Element(itime, 1)
                AvgTime2 = AvgTime2 + PowerThreshed
                ' I realize it's duplicated but want to preserve the integration into one previous analysis
                If SearchFirstPeak = True Then
                    If MagHolder2 >= Threshold Then
                        If Wf1 <= MagHolder2 Then

                            Wf1 = MagHolder2
                            PeakCenter1 = Times.Element(itime, 1)
                            PeakIndexfirst = itime
                        Else
                            SearchFirstPeak = False ' This stops looking for multiple windows 
                        End If
                    Else
                        If Wf1 > 0 Then
                            SearchFirstPeak = False
                        End If
                    End If
                End If

                PeakMags2 = MagHolder2
            Next itime
            ' End of amplitude stuff. the maximum value defining the delay window is the lesser of thresholded data using the noisy data or 0.95 times the total sum of the thresheld data

            AvgTime = AvgTime / AvgTime2
            Dim CCDF As Double = 0
            ' Each crossing of Threshold between neighbours adds 0.5. One isolated lobe crosses
            ' twice, giving 1 component, and a sample exactly equal to Threshold counts on both of
            ' its neighbour pairs.
            For itime As Integer = 1 To Times.NRows - 1
                If (Energy.Element(itime, 1) - Threshold) * (Energy.Element(itime + 1, 1) - Threshold) <= 0 Then
                    CCDF += 0.5
                End If
            Next
            ' Now calculate the delay window. Find the max W such that sum(thresh(|h|^2)>0)>=W
            Dim ProportionOfEnergyInWindow As Double = MechValues(4).MechanismValue(MechanismList1)
            ' Values outside [0.5, 1) fall back to 0.9. For 0.9 the window runs from 5% to 95% of
            ' total energy.
            If ProportionOfEnergyInWindow < 0.5 Or ProportionOfEnergyInWindow >= 1 Then
                ProportionOfEnergyInWindow = 0.9
            End If
            Dim egylowthresh As Double = (1 - ProportionOfEnergyInWindow) / 2
            Dim egyhighthresh As Double = 1 - egylowthresh
            Dim indlow As Integer = 0
            Dim indhigh As Integer = 0
            ' The loop keeps the last bracketing index for each level, so a later pair that also
            ' brackets overrides an earlier one.
            For itime As Integer = 1 To Times.NRows - 1
                If ((IntData.Element(itime, 1) - egylowthresh * IntData.Element(Times.NRows, 1)) * (IntData.Element(itime + 1, 1) - egylowthresh * IntData.Element(Times.NRows, 1)) <= 0) Then
                    indlow = itime
                End If
                If ((IntData.Element(itime, 1) - egyhighthresh * IntData.Element(Times.NRows, 1)) * (IntData.Element(itime + 1, 1) - egyhighthresh * IntData.Element(Times.NRows, 1)) <= 0) Then
                    indhigh = itime
                End If
            Next
            Dim WinMinVal As Double = 0.0
            Dim WinMaxVal As Double = 0.0
            ' Both bounds must be found; otherwise WinMinVal and WinMaxVal stay 0 and row 3
            ' reports 0.
            If indlow > 0 And indhigh > 0 Then
                If indlow = 1 Then
                    indlow = 2
                End If
                WinMinVal = (Times.Element(indlow + 1, 1) + Times.Element(indlow, 1)) / 2
                ' Only define interpolation if the difference is non zero. 
                ' This should always be the case since we have determined the indices as bracketing the 
                ' egylowthresh value
                If (IntData.Element(indlow + 1, 1) <> IntData.Element(indlow, 1)) Then
                    ' The same linear interpolation is applied to the cumulative energy rather
                    ' than to time, giving the time where IntData reaches the low fraction of the
                    ' total.
                    WinMinVal = Times.Element(indlow, 1) + (egylowthresh * IntData.Element(Times.NRows, 1) - IntData.Element(indlow, 1)) * (Times.Element(indlow + 1, 1) - Times.Element(indlow, 1)) / (IntData.Element(indlow + 1, 1) - IntData.Element(indlow, 1))
                End If
                WinMaxVal = (Times.Element(indhigh + 1, 1) + Times.Element(indhigh, 1)) / 2
                If (IntData.Element(indhigh + 1, 1) <> IntData.Element(indhigh, 1)) Then
                    WinMaxVal = Times.Element(indhigh, 1) + (egyhighthresh * IntData.Element(Times.NRows, 1) - IntData.Element(indhigh, 1)) * (Times.Element(indhigh + 1, 1) - Times.Element(indhigh, 1)) / (IntData.Element(indhigh + 1, 1) - IntData.Element(indhigh, 1))
                End If
            End If

            ' Calculate the RMS delay with the thresholded PDP. 
            Dim RMSDelay2 As Double = 0
            For itime As Integer = 1 To Times.NRows
                RMSDelay2 = RMSDelay2 + HPAEnergy.Element(itime, 1) * (Times.Element(itime, 1) - AvgTime) ^ 2
            Next
            ' This is the square root of the second central moment, using the same weights and
            ' normalizer as AvgTime.
            RMSDelay2 = sqrt(RMSDelay2 / AvgTime2)

            ' The columns are time, then the real and imaginary parts of column 1 of CBB.
            Dim NewGroupDelay As New RealMatrix(Times.NRows, 3, ".complex")
            NewGroupDelay.Vector(1) = Times
            NewGroupDelay.Vector(2) = CBB.VectorRealPart(1)
            NewGroupDelay.Vector(3) = CBB.VectorImagPart(1)
            ' Column 1 holds the row number and column 2 the value. The row order must stay in
            ' step with the list in getDescription. Rows 12 to 15 are only written when a first
            ' peak was found.
            Dim NewVariables As New RealMatrix(15, 2, ".variables")

            ' Set variables
            ' Note that the calculations assume a sampling on a regular grid; this breaks down if the spacing is irregular.
            NewVariables.Element(1, 1) = 1 ' row index
            NewVariables.Element(1, 2) = AvgTime - PeakCenter1
            NewVariables.Element(2, 1) = 2
            NewVariables.Element(2, 2) = RMSDelay2
            NewVariables.Element(3, 1) = 3
            NewVariables.Element(3, 2) = WinMaxVal - WinMinVal
            NewVariables.Element(4, 1) = 4
            NewVariables.Element(4, 2) = PrinLopeSteppedArrivalTime - OffsetToFirstPeak
            NewVariables.Element(5, 1) = 5
            NewVariables.Element(5, 2) = CCDF
            NewVariables.Element(6, 1) = 6
            NewVariables.Element(6, 2) = AverageGroupDelay
            NewVariables.Element(7, 1) = 7
            NewVariables.Element(7, 2) = Sqrt(PathLoss)
            NewVariables.Element(8, 1) = 8
            NewVariables.Element(8, 2) = AvgTime
            NewVariables.Element(9, 1) = 9
            NewVariables.Element(9, 2) = PeakCenter1
            NewVariables.Element(10, 1) = 10
            NewVariables.Element(10, 2) = AvgTime - PeakCenter2
            NewVariables.Element(11, 1) = 11
            NewVariables.Element(11, 2) = PeakCenter2
            NewVariables.Element(12, 1) = 12
            NewVariables.Element(13, 1) = 13
            NewVariables.Element(14, 1) = 14
            NewVariables.Element(15, 1) = 15

            ' Calculating the location of each peak using a fit to nearby heights and then re-calculating the delay spread using the fits.
            ' the fitted times.
            ' This is more reasonable than the IUT definition when trying to get uncertainties.
            If PeakIndexfirst > 0 Then
                PeakCenterFit1 = PeakCenter(PeakIndexfirst, Times, Energy)

                PeakCenterFit2 = PeakCenter(PeakIndexlast, Times, Energy)
                NewVariables.Element(12, 2) = AvgTime - PeakCenterFit1
                NewVariables.Element(13, 2) = PeakCenterFit1
                NewVariables.Element(14, 2) = AvgTime - PeakCenterFit2
                NewVariables.Element(15, 2) = PeakCenterFit2
            End If

            Return New Object() {PDPabs, NewGroupDelay, NewVariables, GroupDelay, CDF, HPA}

        End Function


        ''' <summary>
        ''' This widens a region around PeakIndex while power relative to the peak stays above 0.3.
        ''' Each loop stops one sample past the last one above the ratio, or at the array ends, so
        ''' the region includes one low sample on each side.
        ''' </summary>
        Private Function PeakCenter(ByVal PeakIndex As Integer, ByRef Times As RealMatrix, ByRef PowerThreshed As RealMatrix) As Double
            ' Given the time and power for all the peaks this function determines a more reasonable
            ' location of the peak power and returns the fit value.
            ' Fit threshold
            Const WidthThresh As Double = 0.3
            Dim minindex As Integer = PeakIndex
            Dim maxindex As Integer = PeakIndex
            Dim PeakPower As Double = PowerThreshed.Element(PeakIndex, 1)
            ' Find the region around this peak with normalized power greater than WidthThresh.
            Do While (minindex > 1) And (PowerThreshed.Element(minindex, 1) / PeakPower > WidthThresh)
                minindex -= 1
            Loop
            Do While (maxindex < PowerThreshed.NRows) And (PowerThreshed.Element(maxindex, 1) / PeakPower > WidthThresh)
                maxindex += 1
            Loop
            ' Get the fit area.
            Dim PeakRegionPower As New RealMatrix(1 + maxindex - minindex, 1, "")
            Dim PeakRegionTimes As New RealMatrix(1 + maxindex - minindex, 1, "")
            Dim irow As Integer
            Dim imaxrow As Integer
            For irow = 1 To PeakRegionPower.NRows
                PeakRegionPower.Element(irow, 1) = PowerThreshed.Element(minindex - 1 + irow, 1)
                PeakRegionTimes.Element(irow, 1) = Times.Element(minindex - 1 + irow, 1)
            Next
            ' Fit to roughly a quarter of the data.
            imaxrow = CInt(PeakRegionPower.NRows / 4)
            Dim ReturnNotFit As Integer = 0
            If imaxrow < 3 Then
                ReturnNotFit = 1
            End If
            ' Fit the leading edge.
            If imaxrow < 2 Then
                ' No fit possible, just return the time of the peak.
                PeakCenter = Times.Element(PeakIndex, 1)
            Else
                ' Find where the power crosses 0.5 on the leading and trailing edges.
                Dim leadingdge As Double = findtrImp_wls2(PeakRegionTimes, PeakRegionPower, 0.5, imaxrow, -1, ReturnNotFit, 0, False)
                Dim trailingdge As Double = findtrImp_wls2(PeakRegionTimes, PeakRegionPower, 0.5, imaxrow, 1, ReturnNotFit, 0, False)
                PeakCenter = 0.5 * (leadingdge + trailingdge)
            End If
        End Function
#End Region


    End Class
        <Serializable()> _
    Partial Public Class Post_PDP_TemporalInput : Implements ICloneable

#Region "Members"
        Private myPullDownSelection1 As Integer = -1
        Private myPullDownSelection2 As Integer = -1
        Private myPullDownSelection3 As Integer = -1
        Private myTextBoxContents As String = ""

#End Region

        ''' <summary>
        ''' This deep-copies through a BinaryFormatter round trip. The class must stay
        ''' &lt;Serializable()&gt; and every field must be serializable, or Serialize throws.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim ms As New MemoryStream()
            Dim bf As New BinaryFormatter()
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
                Return New String() {"Temporal PDP (.waveform)", "PDP noise threshold (dB, .parameter)", "Delay-interval threshold (dB, .parameter)", "Threshold for the number of multipath components (dB, .parameter)", "Proportion of energy in delay window (0.90 default, .parameter)", "Optional user scaling factor (dB, .parameter)"}
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Return New String() {".meas", ".meas", ".parameter", ".waveform", ".meas"}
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

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' The array must have at least three elements, or an IndexOutOfRangeException is
                ' thrown.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                Return New String() {"This post processor calculates various metrics from the maximum-scaled power delay profile of the channel.", Nothing, "The power delay profile PDPamplitude is normalized so that when S21=1, the PDP is 1 at time 0.", Nothing, "The module returns a .variables file with the Average delay relative to the position of the first peak, RMS delay spread, delay window, delay interval, the number of multipath or signal components, the average group delay in ns, and the RMS path loss (in units of amplitude, not power, so look at this in dB), the average delay in absolute time, the position of the first peak in absolute time, the average delay with respect to highest peak, and the position of highest peak in absolute time. These values are followed by four calculations made with respect to fitted arrival times. This is more reasonable than the IUT definition when trying to get uncertainties. These values are the average fitted delay with respect to first peak, the position of first peak in absolute fitted time, the average fitted  delay with respect to highest peak, and the position of highest peak in absolute fitted time.", Nothing, "Written by Alex Morgan and Sam Carter."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".power"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                getTitle = "Calculate mterics from power-delay profile"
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

        Public ReadOnly Property GetOutputNames() As String()
            Get
                Return New String() {"\PDPamplitude", "\Metrics"}
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Time at which a sampled pulse crosses Level times its peak amplitude, on the rising edge before
    ''' the peak (Edge = -1) or on the falling edge after it (Edge = 1). The crossings of the level on that
    ''' edge are located first; the fit is centred on the mean of all of them (Centering 0) or midway
    ''' between the first and the last (Centering 1). A least-squares polynomial, quadratic (FitType 0) or
    ''' straight line (FitType 1), is fitted to the NFit samples around that centre and solved for the
    ''' level. With no crossing on that edge the time of the edge's outermost sample is returned.
    ''' FirstTime marks the first call of a run; it changes nothing in the result.
    ''' </summary>
    Public Function findtrImp_wls2(ByVal Times As RealMatrix, ByVal Amplitudes As RealMatrix, ByVal Level As Double, ByVal NFit As Integer, _
                                   ByVal Edge As Integer, ByVal FitType As Integer, ByVal Centering As Integer, ByVal FirstTime As Boolean) As Double
        Dim N As Integer = Amplitudes.NRows
        Dim PeakIndex As Integer = 1
        For i As Integer = 2 To N
            If Amplitudes.Element(i, 1) > Amplitudes.Element(PeakIndex, 1) Then PeakIndex = i
        Next
        Dim Target As Double = Level * Amplitudes.Element(PeakIndex, 1)
        ' Crossings as fractional sample positions: the crossing lies between samples i and i + 1.
        Dim Crossings As New List(Of Double)
        Dim FirstRow As Integer = If(Edge < 0, 1, PeakIndex)
        Dim LastRow As Integer = If(Edge < 0, PeakIndex - 1, N - 1)
        For i As Integer = FirstRow To LastRow
            Dim y1 As Double = Amplitudes.Element(i, 1) - Target
            Dim y2 As Double = Amplitudes.Element(i + 1, 1) - Target
            If (Edge < 0 AndAlso y1 < 0 AndAlso y2 >= 0) OrElse (Edge >= 0 AndAlso y1 >= 0 AndAlso y2 < 0) Then
                Crossings.Add(i + y1 / (y1 - y2))
            End If
        Next
        If Crossings.Count = 0 Then Return Times.Element(If(Edge < 0, 1, N), 1)
        Dim Center As Double
        If Centering = 1 Then
            Center = 0.5 * (Crossings(0) + Crossings(Crossings.Count - 1))
        Else
            Center = Crossings.Average()
        End If
        Dim iC As Integer = Math.Min(Math.Max(CInt(Math.Floor(Center)), 1), N - 1)
        ' NFit samples around the interval iC .. iC + 1, kept inside the record.
        If NFit < 2 Then NFit = 2
        If NFit > N Then NFit = N
        Dim iStart As Integer = iC - NFit \ 2 + 1
        iStart = Math.Max(1, Math.Min(iStart, N - NFit + 1))
        Dim Degree As Integer = If(FitType = 0 AndAlso NFit >= 3, 2, 1)
        Dim t0 As Double = Times.Element(iC, 1)
        Dim h As Double = Times.Element(iC + 1, 1) - t0
        If h = 0 Then h = 1
        ' Normal equations of the least-squares fit in u = (t - t0)/h.
        Dim M(Degree, Degree + 1) As Double
        For i As Integer = iStart To iStart + NFit - 1
            Dim u As Double = (Times.Element(i, 1) - t0) / h
            Dim y As Double = Amplitudes.Element(i, 1) - Target
            For r As Integer = 0 To Degree
                For c As Integer = 0 To Degree
                    M(r, c) += u ^ (r + c)
                Next
                M(r, Degree + 1) += y * u ^ r
            Next
        Next
        For c As Integer = 0 To Degree
            Dim p As Integer = c
            For r As Integer = c + 1 To Degree
                If Math.Abs(M(r, c)) > Math.Abs(M(p, c)) Then p = r
            Next
            For k As Integer = 0 To Degree + 1
                Dim tmp As Double = M(c, k) : M(c, k) = M(p, k) : M(p, k) = tmp
            Next
            For r As Integer = 0 To Degree
                If r <> c AndAlso M(c, c) <> 0 Then
                    Dim f As Double = M(r, c) / M(c, c)
                    For k As Integer = c To Degree + 1
                        M(r, k) -= f * M(c, k)
                    Next
                End If
            Next
        Next
        Dim a(Degree) As Double
        For r As Integer = 0 To Degree
            a(r) = If(M(r, r) <> 0, M(r, Degree + 1) / M(r, r), 0)
        Next
        ' The crossing nearest the centre of the located crossings.
        Dim uCenter As Double = Center - iC
        Dim uCross As Double = uCenter
        If Degree = 2 AndAlso a(2) <> 0 Then
            Dim Disc As Double = a(1) * a(1) - 4 * a(2) * a(0)
            If Disc >= 0 Then
                Dim r1 As Double = (-a(1) + Math.Sqrt(Disc)) / (2 * a(2))
                Dim r2 As Double = (-a(1) - Math.Sqrt(Disc)) / (2 * a(2))
                uCross = If(Math.Abs(r1 - uCenter) <= Math.Abs(r2 - uCenter), r1, r2)
            ElseIf a(1) <> 0 Then
                uCross = -a(0) / a(1)
            End If
        ElseIf a(1) <> 0 Then
            uCross = -a(0) / a(1)
        End If
        Return t0 + uCross * h
    End Function
#End Region

End Module
