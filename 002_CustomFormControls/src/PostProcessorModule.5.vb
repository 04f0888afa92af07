' Part of a post-processor that turns two-port channel measurements into a power-delay profile and
' group delay. The read-only properties give the host its input labels, file extensions, pull-down
' entries, description, title and output names. setPullDownSelections stores the filter and
' group-delay averaging choices, so it must run before getRealMatrix, which reads them.
' getRealMatrix divides the measured transmission terms by a reference, weights them with the
' chosen window and transforms them to an impulse response at the requested times. It then derives
' group delay from the unwrapped phase and passes everything, with its normalization sums, to
' PDP_Calculations.
Imports Complex_Number_Class

Partial Public Module PostProcessorModule

    Partial Public Class Post_PDP
        Implements ICloneable
        'Declare private variables
        Public ReadOnly Property getNameList() As String()
            Get
                ' getRealMatrix reads MechValues(0) as the reference S-parameters and
                ' MechValues(6) as the optional filter, so the first and last entries here line up
                ' with those indices.
                Return {"Reference measurement for scattering-parameter normalization (.s2p)", _
                        "PDP noise threshold (dB, .parameter)", _
                        "Delay-interval threshold (dB, .parameter)", _
                        "Threshold for the number of multipath components (dB, .parameter)", _
                        "Proportion of energy in delay window (0.90 default, .parameter)", _
                        "Bandwidth scale for area-scaled PDP (0 default, .parameter)", _
                        "Optional user filter (frequency-domain, real, .complex)"}
            End Get
        End Property
        Public ReadOnly Property SetFileExtensions As String()
            Get
                Return {".meas", ".s2p", ".parameter", ".waveform", ".complex"}
            End Get
        End Property
        Public ReadOnly Property getPullDownList1() As String()
            Get
                ' The position of each entry is the value getRealMatrix tests in
                ' myPullDownSelection1: 0 for no window, 1 for Hamming, 2 and 3 for the two
                ' sinc-squared forms, 4 for the user filter.
                Return {"Do not filter the VNA channel measurements", _
                        "Apply a Hamming filter to the VNA channel measurements", _
                        "Apply sinc^2 filter to the VNA channel measurements", _
                        "Apply sinc^2 filter with no DC to the VNA channel measurements", _
                        "Optional real FD filter entered into front panel"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                ' Entry positions 0 to 3 select no smoothing or a 3, 5 or 7 point box-car average
                ' of the group delay in getRealMatrix.
                Return {"No Group-Delay averaging", _
                        "3-point box-car average", _
                        "5-point box-car average", _
                        "7-point box-car average"}
            End Get
        End Property

        Public ReadOnly Property getPullDownList3() As String()
            Get
                ' There is no third pull-down list, but setPullDownSelections still reads a third
                ' element.
                Return Nothing
            End Get
        End Property

        Public WriteOnly Property setPullDownSelections() As Integer()
            Set(ByVal value As Integer())
                ' The array needs at least three elements. Element 0 chooses the frequency window
                ' and element 1 the group-delay smoothing.
                myPullDownSelection1 = value(0)
                myPullDownSelection2 = value(1)
                myPullDownSelection3 = value(2)
            End Set
        End Property

        Public ReadOnly Property getDescription() As String()
            Get
                getDescription = { _
                    "This post processor calculates channel impulse response and power delay profile from the scattering parameters S21 and S12 of the channel.", _
                    Nothing, _
                    "The power delay profile PDPamplitude is normalized so that when S21=1, the PDP is 1 at time 0.", _
                    Nothing, _
                    "The power delay profile PowerAreaNormPDPamplitude is scaled so that the integral of its square wrt time is equal to 1 when S21=1. You can then multiply the square of PowerAreaNormPDPamplitude by the transmitted power to get a PDP normalized so that the integral of the square of the PDP over a time interval gives the power in that interval. The user can also enter an optional bandwidth to further scale the area-scaled PDP. This multiplies the area-scaled PDP by 1/sqrt(BW) if BW>0.", _
                    Nothing, _
                    "The power delay profile DiscreteNormPDPamplitude is scaled so that the sum of the squares if the discrete values are equal to 1 when S21=1.", _
                    Nothing, _
                    "The times at which the power-delay profile is determined MUST BE set with the Run>Set output times pull-down menu. The default frequency list is determined from the data to be corrected in the lower input box of this post processor.", _
                    Nothing, _
                    "The module also returns a .variables file with the Average delay relative to the position of the first peak, RMS delay spread, delay window, delay interval, the number of multipath or signal components, the average group delay in ns, and the RMS path loss (in units of amplitude, not power, so look at this in dB), the average delay in absolute time, the position of the first peak in absolute time, the average delay with respect to highest peak, and the position of highest peak in absolute time. These values are followed by four calculations made with respect to fitted arrival times. This is more reasonable than the IUT definition when trying to get uncertainties. These values are the average fitted delay with respect to first peak, the position of first peak in absolute fitted time, the average fitted  delay with respect to highest peak, and the position of highest peak in absolute fitted time.", _
                    Nothing, _
                    "The 'Time step for discrete sum scaling' is used to replicate scaling of the PDP for discrete systems for which the path gain is determined by summing the squares of discreet values.", _
                    Nothing, _
                    "Written by Alex Morgan and Casey Lee."}
            End Get
        End Property

        Public ReadOnly Property getResultExtension As String
            Get
                Return ".power"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Dim Title As String
                Title = "Calculate power-delay profile from VNA measurements"
                Return Title

            End Get
        End Property

        Public ReadOnly Property setConditionLocations() As Integer()
            Get
                Return {-1}
            End Get
        End Property

        Public ReadOnly Property setConditionNameList() As String()
            Get
                Return {""}
            End Get
        End Property

        Public ReadOnly Property GetOutputNames() As String()
            Get
                Return {"\PDPamplitude", _
                        "\CBBrepresentation", _
                        "\Metrics", _
                        "\GroupDelay", _
                        "\PowerAreaNormPDPamplitude", _
                        "\DiscreteNormPDPamplitude"}
            End Get
        End Property

        Public Function getRealMatrix(ByVal MechValues() As Object, ByVal MechanismList1 As MechanismList, ByVal MultipleModelInput() As Object) As Object()

            Dim myVNAData, myVNANoise As RealMatrix
            Dim PDPThreshold As Double

            ' The arrays hold Object, so these calls are late-bound. The first model input
            ' supplies the channel measurement, and the first mechanism value supplies the
            ' reference used to normalize it.
            myVNAData = MultipleModelInput(0).getSParams(MechanismList1)

            myVNANoise = MechValues(0).getSParams(MechanismList1)

            ' The entry at index 5 is the threshold passed on to PDP_Calculations. Zero or a
            ' negative value becomes 1.0. A positive value is scaled by 10^9, so 2 becomes 2e9.
            PDPThreshold = MechValues(5).MechanismValue(MechanismList1)
            If PDPThreshold <= 0 Then
                PDPThreshold = 1.0
            Else
                PDPThreshold = PDPThreshold * 10 ^ (9)
            End If

            ''start filtering section
            ''filter channel
            Dim FilteredVNAData As RealMatrix
            ' The filter file is read only when pull-down choice 4 is active. Otherwise the
            ' variable just points at the channel data, which the window loop never reads in that
            ' case.
            If myPullDownSelection1 = 4 Then
                FilteredVNAData = MechValues(6).getSParams(MechanismList1)
            Else
                FilteredVNAData = myVNAData
            End If
            ''end filtering section


            Dim NumberOfFrequencies As Integer
            ' Every loop below indexes the data, the reference and the optional filter by the same
            ' row numbers. The reference and filter therefore need at least this many rows, on the
            ' same frequency grid.
            NumberOfFrequencies = myVNAData.NRows
            Dim FrequencyMatrix, TimeMatrix As RealMatrix
            Dim SParameters, FilteredSParameters As ComplexMatrix
            Dim SMagSquared_total, SMag_total As Double
            Dim SMagSquared_ave, SMag_ave As Double
            Dim i, j As Integer
            Dim AllS21, AllS12 As Double
            ''define the frequency matrix
            FrequencyMatrix = New RealMatrix(NumberOfFrequencies, 1, "")
            ' Column 1 of the channel data holds the frequencies and replaces the matrix allocated
            ' on the line above.
            FrequencyMatrix = myVNAData.Vector(1)

            ''define the initial complex matrices
            SParameters = New ComplexMatrix(NumberOfFrequencies, 1)
            FilteredSParameters = New ComplexMatrix(NumberOfFrequencies, 1)

            ''change starting value of sum of S-parameter magnitudes for Power-delay profile
            SMag_total = 0
            SMagSquared_total = 0

            ''determine S-parameters of channel
            ''determine if average of S21 and S12 is being used to determine the impulse response
            ''if S21 and S12 vary widely, use the most reasonable one, especially if this is to
            ''be inversed fourier transformed, which leads to a non-causal impulse response when 
            ''something not like a truncated sinc function

            For i = 1 To NumberOfFrequencies

                ' Columns 4,5 and 6,7 are read as real/imaginary pairs. The channel response is
                ' the average of the two pairs divided by the same average from the reference, row
                ' by row.
                SParameters.Element(i, 1) = toComplex(0.5 * (myVNAData.Element(i, 4) + myVNAData.Element(i, 6)), _
                                                    0.5 * (myVNAData.Element(i, 5) + myVNAData.Element(i, 7))) / _
                                            toComplex(0.5 * (myVNANoise.Element(i, 4) + myVNANoise.Element(i, 6)), _
                                                    0.5 * (myVNANoise.Element(i, 5) + myVNANoise.Element(i, 7)))
                ''changes to find S-parameters of channel
                AllS21 = AllS21 + Math.Abs(myVNAData.Element(i, 4)) + Math.Abs(myVNAData.Element(i, 5))
                ' Both sums start at zero because VB initializes Double locals. They add up
                ' magnitudes over all frequencies so the two directions can be compared below.
                AllS12 = AllS12 + Math.Abs(myVNAData.Element(i, 6)) + Math.Abs(myVNAData.Element(i, 7))

                ''end changes to find S-parameters of channel

            Next i

            ' When the relative difference of the two sums exceeds 0.5, only the stronger
            ' direction is used. Sums 3 and 1 give 2/4 = 0.5 and keep the average, while 4 and 1
            ' give 3/5 = 0.6 and switch to columns 4,5. If both sums are zero, the ratio is NaN,
            ' the test is false and the average stays.
            If Math.Abs(AllS21 - AllS12) / (AllS21 + AllS12) > 0.5 Then
                For i = 1 To NumberOfFrequencies
                    If AllS21 > AllS12 Then
                        ' Only the numerator changes here. The divisor is still the averaged
                        ' reference, as in the first loop.
                        SParameters.Element(i, 1) = toComplex(myVNAData.Element(i, 4), myVNAData.Element(i, 5)) / _
                                            toComplex(0.5 * (myVNANoise.Element(i, 4) + myVNANoise.Element(i, 6)), _
                                                    0.5 * (myVNANoise.Element(i, 5) + myVNANoise.Element(i, 7)))
                    Else
                        SParameters.Element(i, 1) = toComplex(myVNAData.Element(i, 6), myVNAData.Element(i, 7)) / _
                                            toComplex(0.5 * (myVNANoise.Element(i, 4) + myVNANoise.Element(i, 6)), _
                                                    0.5 * (myVNANoise.Element(i, 5) + myVNANoise.Element(i, 7)))

                    End If
                Next i
            End If
            ''end changes to find S-parameters of channel

            ''end determine S-parameters of channel

            ''find field in Hz that replaces delta omega in equations, and multiply this by the time to get the exponentials in the integrals
            Dim DoubleDeltaF As Double
            ' This is the midpoint of the first and last frequency; for example, 1 GHz and 3 GHz
            ' give 2 GHz. The transform subtracts it from each frequency, so the phase term
            ' rotates about the band centre rather than about zero frequency.
            DoubleDeltaF = 0.5 * (FrequencyMatrix.Element(NumberOfFrequencies, 1) + FrequencyMatrix.Element(1, 1))

            ''initialize sums of S21 magnitude 

            Dim SMagDiscreteSumSquared_total As Double
            SMagDiscreteSumSquared_total = 0
            ' This flag is set only when a user-filter row has a significant imaginary part. It
            ' drives the warning below.
            Dim useFilter As Boolean = False

            ''filter S-parameters if desired, multiply raw or filtered S-parameters by filter, add product to total
            ''choose filter , add 1's to get least ringing in impulse response when truncated
            For i = 1 To NumberOfFrequencies

                ' Each row gets a real weight. The weight multiplies the S-parameter, and the sum
                ' of the weights and the sum of their squares are kept for the normalizations that
                ' follow.
                Dim Hamming As Double = 1.0
                Select Case myPullDownSelection1
                    Case -1, 0
                        Hamming = 1.0
                    Case 1
                        Dim x As Double
                        ' The window cases divide by NumberOfFrequencies - 1, so they assume at
                        ' least two frequency rows.
                        x = (i - 1) / (NumberOfFrequencies - 1) * 2 * Math.PI
                        ' Hamming window across the band. With 5 rows, row 1 gives 0.53836 -
                        ' 0.46164 = 0.07672 and row 3 (x = π) gives 1.0.
                        Hamming = 0.53836 - 0.46164 * Math.Cos(x)
                    Case 2, 3
                        Dim X_2Value As Double
                        ' X runs from -π at the first row to π at the last, so the squared sinc
                        ' peaks at the band centre and falls to about zero at both ends.
                        X_2Value = (i - 1) / (NumberOfFrequencies - 1) * 2 * Math.PI - Math.PI
                        If myPullDownSelection1 = 2 Then
                            If X_2Value <> 0 Then
                                Hamming = (Math.Sin(X_2Value) / X_2Value) * (Math.Sin(X_2Value) / X_2Value)
                            Else
                                ' At the exact centre, sin(X)/X is 0/0, so its limit of 1 is used
                                ' instead.
                                Hamming = 1.0
                            End If
                        Else
                            ' Option 3 uses the squared sinc and zeroes every row within 0.75 of
                            ' the centre index. With 5 rows only row 3 is zeroed. With 6 rows the
                            ' centre is 3.5, so rows 3 and 4 are both zeroed.
                            If (X_2Value <> 0) And (Math.Abs(i - (NumberOfFrequencies + 1) / 2) > 0.75) Then
                                Hamming = (Math.Sin(X_2Value) / X_2Value) * (Math.Sin(X_2Value) / X_2Value)
                            Else
                                Hamming = 0
                            End If
                        End If
                    Case 4
                        ' Column 2 of the filter file is taken as the real weight. Column 3 is
                        ' compared against it only to decide whether to warn.
                        Hamming = FilteredVNAData.Element(i, 2)
                        ' An imaginary part above 0.1% of the real part counts as significant. A
                        ' real weight of 2 with an imaginary part of 0.01 trips it, because 0.01 >
                        ' 0.002.
                        If Math.Abs(FilteredVNAData.Element(i, 3)) > 0.001 * Math.Abs(Hamming) Then useFilter = True

                End Select

                ' The window is applied as a purely real factor, so it changes the magnitude
                ' without adding any phase.
                FilteredSParameters.Element(i, 1) = SParameters.Element(i, 1) * toComplex(Hamming, 0.0)
                SMagDiscreteSumSquared_total = SMagDiscreteSumSquared_total + modComplexFunctions.Abs(FilteredSParameters.Element(i, 1)) ^ 2
                ' With no window, each weight is 1, so SMag_total ends at NumberOfFrequencies and
                ' SMag_ave at 1.
                SMag_total = SMag_total + Hamming
                SMagSquared_total = SMagSquared_total + Hamming ^ 2

            Next i

            ' The warning is raised only on the initializing pass. Any imaginary filter values are
            ' simply dropped, because only column 2 enters the weight.
            If useFilter And MechanismList1.InitializeFlag Then
                MechanismList1.ErrorReport = "Warning: Filters can only have real values. Imaginary part ignored."
            End If

            ''average S-parameter magnitudes
            SMag_ave = SMag_total / NumberOfFrequencies
            SMagSquared_ave = SMagSquared_total / NumberOfFrequencies

            ''find discrete-sum scale factor.
            ''make average reflect discrete sum
            SMagDiscreteSumSquared_total = SMagDiscreteSumSquared_total / (NumberOfFrequencies * SMagSquared_ave)

            ''end: find field in Hz that replaces delta omega in equations, and multiply this by the time to get the exponentials in the integrals

            TimeMatrix = New RealMatrix(MechanismList1.TimeList.NRows, 1, "")
            Dim ImpulseResponse As ComplexMatrix
            ImpulseResponse = New ComplexMatrix(MechanismList1.TimeList.NRows, 1)
            ' The output times come from the mechanism list, not from the data. The impulse
            ' response gets one row per requested time.
            TimeMatrix.Vector(1) = MechanismList1.TimeList

            ''determine channel impulse response 
            Dim ScratchComplex As Complex
            ' This is the imaginary unit j used in the exponent of the transform.
            ScratchComplex = New Complex(0.0, 1.0)

            ''diskrete transformation
            For i = 1 To TimeMatrix.NRows
                Dim Sum As New Complex(0.0, 0.0)
                For j = 1 To NumberOfFrequencies
                    Sum = Sum + FilteredSParameters.Element(j, 1) _
                              * modComplexFunctions.Exp(ScratchComplex * 2 * Math.PI * TimeMatrix.Element(i, 1) _
                              * (FrequencyMatrix.Element(j, 1) - DoubleDeltaF))

                Next j

                ' Dividing by SMag_ave * N, the sum of the weights, gives 1 at time 0 when S = 1.
                ' Each term is then weight × exp(0), so the sum equals the divisor.
                ImpulseResponse.Element(i, 1) = 1 / (SMag_ave * NumberOfFrequencies) * Sum

            Next i
            ''end of diskrete transformation


            ''find average time step at data points.
            ''first put the frequency and it's derivative
            ''in a matrix to make calculations easier

            Dim NFFreq As Integer
            NFFreq = FrequencyMatrix.NRows
            Dim PhaseVector, GroupDelayMatrix, ScaledValueMatrix As RealMatrix
            PhaseVector = New RealMatrix(SParameters.NRows, 1, "")
            ' Column 1 holds the frequencies, column 2 the group delay and column 3 is left as
            ' created. Column 2 keeps its initial value when there are too few rows to
            ' differentiate.
            GroupDelayMatrix = New RealMatrix(SParameters.NRows, 3, ".complex")
            ScaledValueMatrix = New RealMatrix(SParameters.NRows, 1, "")
            Dim DT_ave As Double

            ''calculate the derivative of the phase
            DT_ave = 0
            GroupDelayMatrix.Vector(1) = FrequencyMatrix

            ' Group delay is computed only with more than three rows. Otherwise DT_ave stays 0 and
            ' the division below still returns 0.
            If SParameters.NRows > 3 Then
                ' Phase comes from the unwindowed S-parameters, so the window choice does not
                ' affect group delay.
                PhaseVector = UnWrap(SParameters)

                ' Group delay is -dφ/(2π df). The end rows use one-sided differences and the inner
                ' rows use centred ones. A phase fall of 0.2π rad over 1 MHz gives 0.2π/(2π·1e6) =
                ' 1e-7 s.
                GroupDelayMatrix.Element(1, 2) = -(PhaseVector.Element(2, 1) - _
                                                           PhaseVector.Element(1, 1)) _
                                                           / _
                                                           (2 * Math.PI * (FrequencyMatrix.Element(2, 1) - _
                                                           FrequencyMatrix.Element(1, 1)))

                DT_ave = DT_ave + GroupDelayMatrix.Element(1, 2)

                GroupDelayMatrix.Element(NFFreq, 2) = -(PhaseVector.Element(NFFreq, 1) - _
                                                         PhaseVector.Element(NFFreq - 1, 1)) _
                                                         / _
                                                         (2 * Math.PI * (FrequencyMatrix.Element(NFFreq, 1) - _
                                                         FrequencyMatrix.Element(NFFreq - 1, 1)))

                DT_ave = DT_ave + GroupDelayMatrix.Element(NFFreq, 2)

                For i = 2 To NFFreq - 1
                    GroupDelayMatrix.Element(i, 2) = -(PhaseVector.Element(i + 1, 1) - PhaseVector.Element(i - 1, 1)) _
                                                         / _
                                                         (2 * Math.PI * (FrequencyMatrix.Element(i + 1, 1) - _
                                                         FrequencyMatrix.Element(i - 1, 1)))

                    DT_ave = DT_ave + GroupDelayMatrix.Element(i, 2)
                Next i

            End If

            ' DT_ave is the mean of the raw group delays. It is taken before any smoothing, so the
            ' averaging choice below never changes it.
            DT_ave = DT_ave / NFFreq
            ''end find time step at data points
            ''Do sum scaling
            Select Case myPullDownSelection2
                Case 1
                    ' Each case writes into a separate matrix and then swaps it into column 2.
                    ' Every average therefore reads only unsmoothed values; averaging in place
                    ' would feed already-smoothed values into later rows.
                    If SParameters.NRows > 3 Then

                        ''filter alternately low and high frequencies out of DT
                        ScaledValueMatrix.Element(1, 1) = (GroupDelayMatrix.Element(1, 2) + _
                                                          GroupDelayMatrix.Element(2, 2)) / 2.0
                        ' At the ends the window shrinks to the points that exist, so the first
                        ' row averages rows 1 and 2 only.
                        ScaledValueMatrix.Element(NFFreq, 1) = (GroupDelayMatrix.Element(NFFreq, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 1, 2)) / 2.0

                        For i = 2 To NFFreq - 1
                            ScaledValueMatrix.Element(i, 1) = (GroupDelayMatrix.Element(i - 1, 2) + _
                                                               GroupDelayMatrix.Element(i, 2) + _
                                                               GroupDelayMatrix.Element(i + 1, 2)) / 3.0
                        Next i

                        GroupDelayMatrix.Vector(2) = ScaledValueMatrix
                    End If
                Case 2
                    ' The 5-point average needs more than five rows, because its edge formulas
                    ' read up to four rows in from each end.
                    If SParameters.NRows > 5 Then

                        ''filter alternately low and high frequencies out of DT
                        ScaledValueMatrix.Element(1, 1) = (GroupDelayMatrix.Element(1, 2) + _
                                                          GroupDelayMatrix.Element(2, 2) + _
                                                          GroupDelayMatrix.Element(3, 2)) / 3.0
                        ScaledValueMatrix.Element(NFFreq, 1) = (GroupDelayMatrix.Element(NFFreq, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 1, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 2, 2)) / 3.0

                        ' Row 2 averages rows 1 to 4, which is one point short of centred on its
                        ' left side, so the window is not symmetric at the edges.
                        ScaledValueMatrix.Element(2, 1) = (GroupDelayMatrix.Element(1, 2) + _
                                                         GroupDelayMatrix.Element(2, 2) + _
                                                         GroupDelayMatrix.Element(3, 2) + _
                                                         GroupDelayMatrix.Element(4, 2)) / 4.0
                        ScaledValueMatrix.Element(NFFreq - 1, 1) = (GroupDelayMatrix.Element(NFFreq, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 1, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 2, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 3, 2)) / 4.0

                        For i = 3 To NFFreq - 2
                            ScaledValueMatrix.Element(i, 1) = (GroupDelayMatrix.Element(i - 2, 2) + _
                                                               GroupDelayMatrix.Element(i - 1, 2) + _
                                                               GroupDelayMatrix.Element(i, 2) + _
                                                               GroupDelayMatrix.Element(i + 1, 2) + _
                                                               GroupDelayMatrix.Element(i + 2, 2)) / 5.0
                        Next i

                        GroupDelayMatrix.Vector(2) = ScaledValueMatrix
                    End If
                Case 3
                    ' The 7-point average needs more than seven rows. Rows 1 to 3 and the last
                    ' three use windows of 4, 5 and 6 points growing inward.
                    If SParameters.NRows > 7 Then

                        ''filter alternately low and high frequencies out of DT
                        ScaledValueMatrix.Element(1, 1) = (GroupDelayMatrix.Element(1, 2) + _
                                                          GroupDelayMatrix.Element(2, 2) + _
                                                          GroupDelayMatrix.Element(3, 2) + _
                                                          GroupDelayMatrix.Element(4, 2)) / 4.0
                        ScaledValueMatrix.Element(NFFreq, 1) = (GroupDelayMatrix.Element(NFFreq, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 1, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 2, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 3, 2)) / 4.0

                        ScaledValueMatrix.Element(2, 1) = (GroupDelayMatrix.Element(1, 2) + _
                                                         GroupDelayMatrix.Element(2, 2) + _
                                                         GroupDelayMatrix.Element(3, 2) + _
                                                         GroupDelayMatrix.Element(4, 2) + _
                                                         GroupDelayMatrix.Element(5, 2)) / 5.0
                        ScaledValueMatrix.Element(NFFreq - 1, 1) = (GroupDelayMatrix.Element(NFFreq, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 1, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 2, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 3, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 4, 2)) / 5.0

                        ScaledValueMatrix.Element(3, 1) = (GroupDelayMatrix.Element(1, 2) + _
                                                          GroupDelayMatrix.Element(2, 2) + _
                                                          GroupDelayMatrix.Element(3, 2) + _
                                                          GroupDelayMatrix.Element(4, 2) + _
                                                          GroupDelayMatrix.Element(5, 2) + _
                                                          GroupDelayMatrix.Element(6, 2)) / 6.0
                        ScaledValueMatrix.Element(NFFreq - 2, 1) = (GroupDelayMatrix.Element(NFFreq, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 1, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 2, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 3, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 4, 2) + _
                                                          GroupDelayMatrix.Element(NFFreq - 5, 2)) / 6.0

                        For i = 4 To NFFreq - 3
                            ScaledValueMatrix.Element(i, 1) = (GroupDelayMatrix.Element(i - 3, 2) + _
                                                               GroupDelayMatrix.Element(i - 2, 2) + _
                                                               GroupDelayMatrix.Element(i - 1, 2) + _
                                                               GroupDelayMatrix.Element(i, 2) + _
                                                               GroupDelayMatrix.Element(i + 1, 2) + _
                                                               GroupDelayMatrix.Element(i + 2, 2) + _
                                                               GroupDelayMatrix.Element(i + 3, 2)) / 7.0
                        Next i


                        GroupDelayMatrix.Vector(2) = ScaledValueMatrix
                    End If
                ' With selection -1 or 0, or any value with no case, column 2 keeps the raw group
                ' delay.
                Case -1, _
                        0
                    'do nothing
            End Select
            ''end Do sum scaling

            ''get the delay profile
            Return PDP_Calculations(MechanismList1, FrequencyMatrix, TimeMatrix, MechValues, ImpulseResponse, NumberOfFrequencies, SMagSquared_ave, SMag_ave, _
                      PDPThreshold, DT_ave, GroupDelayMatrix, SMagDiscreteSumSquared_total)

        End Function

    End Class
End Module
