' Supplies the descriptive metadata for a pair-gain post processor of two antennas, and the
' numerical core that fits S21 against separation distance. setupRAndS21 builds the distance list,
' its range and the averaged transmission values. calcRDependentValues turns each separation, less
' a trial offset r_offset, into a model factor S21fac that combines free-space phase and 1/r
' spreading, pointing and polarization losses, and cable-flex phase. SeriesFit fits a series in
' inverse powers of (r - r_offset) scaled by S21fac, and CalcResidualL2 scores that fit.
' SeriesFitWithOffsetR repeats these steps inside a golden-section search over r_offset, with
' chooseX4 and updateXVals shrinking the bracket.
Imports System.Math
Imports Complex_Number_Class.modComplexFunctions
Imports Complex_Number_Class
Imports System.IO.Path
Partial Public Module PostProcessorModule

#Region " Base PostProcessor "

    Partial Class Post_PairGain
        Implements ICloneable

        ''' <summary>
        ''' Fifteen input descriptions; each names, in parentheses, the file type the input is read
        ''' from, which is .parameter except for the calibration error box (.meas or .s4p).
        ''' </summary>
        Public ReadOnly Property getNameList() As String()
            Get
                Dim List() As String = _
                      {"Theta x AUT pointing error [deg] (.parameter)", _
                       "Theta y AUT pointing error [deg] (.parameter)", _
                       "Theta x Probe pointing error [deg] (.parameter)", _
                       "Theta y Probe pointing error [deg] (.parameter)", _
                       "Polarization angle error AUT [deg] (.parameter)", _
                       "Polarization angle error Probe [deg] (.parameter)", _
                       "VNA calibration error box (solution.meas, .s4p)", _
                       "Reversible systematic phase error due to cable flex [radians/m] (.parameter)", _
                       "AUT 3dB beamwidth in Rx [deg] (.parameter)", _
                       "AUT 3dB beamwidth in Ry [deg] (.parameter)", _
                       "Probe 3dB beamwidth in Rx [deg] (.parameter)", _
                       "Probe 3dB beamwidth in Ry [deg] (.parameter)", _
                       "Lower limit on distance [m] (.parameter)", _
                       "Upper limit on distance [m] (.parameter)", _
                       "Power on r^N for weighting linear solve [unitless] (.parameter)"}
                Return List
            End Get
        End Property

        Public ReadOnly Property SetFileExtensions() As String()
            Get
                Dim ext() As String = {".parameter", ".meas", ".s4p", ".s1p", ".s2p", ".sumofparameters", ".model", ".cascade"}
                Return ext
            End Get
        End Property

        Public ReadOnly Property setFrequencyList() As Integer
            Get
                Return 6
            End Get
        End Property

        Public ReadOnly Property setTimeList() As Integer
            Get
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Indices 0 to 5 select complex magnitude/angle fits with one to six series terms, and
        ''' indices 6 to 16 select power fits with one to eleven terms; SeriesFit compares the
        ''' stored index with Magangcut to decide between complex values and squared magnitudes.
        ''' </summary>
        Public ReadOnly Property getPullDownList1() As String()
            Get
                Dim PullDownList1() As String = {"Single-term Mag/Ang fit", _
                                                 "Two-term Mag/Ang fit", _
                                                 "Three-term Mag/Ang fit", _
                                                 "Four-term Mag/Ang fit", _
                                                 "Five-term Mag/Ang fit", _
                                                 "Six-term Mag/Ang fit", _
                                                 "Single-term power fit", _
                                                 "Two-term power fit", _
                                                 "Three-term power fit", _
                                                 "Four-term power fit", _
                                                 "Five-term power fit", _
                                                 "Six-term power fit", _
                                                 "Seven-term power fit", _
                                                 "Eight-term power fit", _
                                                 "Nine-term power fit", _
                                                 "Ten-term power fit", _
                                                 "Eleven-term power fit"}

                Return PullDownList1
            End Get
        End Property

        Public ReadOnly Property getPullDownList2() As String()
            Get
                Dim PullDownList2() As String = {"Add scattering-parameter errors", _
                                                 "Re-calibrate and add scattering-parameter errors"}

                Return PullDownList2
            End Get
        End Property


        Public ReadOnly Property getPullDownList3() As String()
            Get
                Dim PullDownList3() As String = {"Least-squares fit, no phase center", "Least-squares fit, with phase center search"}

                Return PullDownList3
            End Get
        End Property

        ''' <summary>
        ''' Expects at least three elements: elements 0, 1 and 2 become the first, second and third
        ''' pull-down choices, and a shorter array throws IndexOutOfRangeException.
        ''' </summary>
        Public WriteOnly Property setPullDownSelections() As Integer()

            Set(ByVal IncomingSelection1() As Integer)
                myPullDownSelection1 = IncomingSelection1(0)
                myPullDownSelection2 = IncomingSelection1(1)
                myPullDownSelection3 = IncomingSelection1(2)
            End Set

        End Property

        ''' <summary>
        ''' Help text with one string per paragraph; it states that distance limits of 0 use all the
        ''' data and that N in the r^N weighting may be zero or negative.
        ''' </summary>
        Public ReadOnly Property getDescription() As String()
            Get
                Dim Description() As String = _
                    {"This post processor calculates the pair gain of two antennas: AUT and Probe.  The AUT is stationary, the probe is on the CROMMA robotic arm.", _
                     "The input data is S21 vs distance in the z direction, where positive z is down the AUT line of sight.", _
                     "The probe antenna is rotated around the x-axis 180 deg to face the AUT.  Corrections for pointing errors are included", _
                     "The default frequency list is determined from the VNA calibration errors, but can be over-ridden by checking the upper pull-down menu Run>Set input frequencies (or times).", _
                     "The pointing errors are any known offsets to the aligned antenna direction around the x and y axes.", _
                     "Polarization error for each antenna is any offset in angle around the z-axis", _
                     "VNA calibration error box is a standared input from the MUF.", _
                     "Error due to cable flex is experimentally found effects on phase from cable manipulation.", _
                     "The 3dB beamwidths of the AUT and probe may come from the antenna manufacturer.", _
                     "After looking at the linearity of the phase, choose upper and lower distances to use for fitting.  Values of 0 will use all the data.", _
                     "r^N weighting adjusts the fits to emphasize data at bigger or smaller values of r.  To match the normalization in the old Fortran code,", _
                     "use N=1 for signal, and N=2 for power fits.  Choosing N=0, gives all the raw data equal weight, and N<0 will weight the close data more.", _
                     "Written by Alex Example, Sam Sample, and Pat Placeholder."}

                Return Description
            End Get
        End Property

        Public ReadOnly Property getResultExtension() As String
            Get
                Return ".complex"
            End Get
        End Property

        Public ReadOnly Property getTitle() As String
            Get
                Return "Calculate the pair-gain of two antennas"
            End Get
        End Property

        Public ReadOnly Property GetOutputNames() As String()
            Get
                Return New String() {"\FitCoef", "\PairGain", "\PairPhaseCenter"}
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
        ''' Mirrors x2 about the midpoint of [x1, x3] so the new probe lands in the wider
        ''' sub-interval. Example: x1 = 0, x2 = 0.382, x3 = 1 gives x3 - x2 = 0.618 &gt; 0.382, so
        ''' x4 = 0.618; with x2 = 0.618 instead, x4 = 1 - 0.618 = 0.382. Equal sub-intervals fall to
        ''' the Else branch and give x4 = x2.
        ''' </summary>
        Private Function chooseX4(ByVal x1 As Double, ByVal x2 As Double, ByVal x3 As Double) As Double
            Dim x4 As Double
            'determine whether the new point x4 lies in the x1-x2 or x2-x3 interval
            If (x3 - x2) > (x2 - x1) Then
                x4 = x1 + (x3 - x2)
            Else
                x4 = x3 - (x2 - x1)
            End If
            Return x4
        End Function
        ''' <summary>
        ''' Shrinks the bracket [x1, x3] toward the lower of the two residuals: the better point
        ''' becomes x2, with its residual in fx2, and the worse point becomes the new end on its
        ''' side. Example: x1 = 0, x2 = 0.382, x3 = 1, x4 = 0.618 with fx4 &lt; fx2 gives x1 =
        ''' 0.382, x2 = 0.618, x3 = 1. Like any golden-section step, this only converges to the
        ''' minimum when the residual has a single minimum in the bracket.
        ''' </summary>
        Private Sub updateXVals(ByRef x1 As Double, ByRef x2 As Double, ByRef x3 As Double, ByRef x4 As Double, ByRef fx2 As Double, ByRef fx4 As Double)
            If x4 > x2 Then
                If fx4 < fx2 Then
                    x1 = x2 'x2=x1, x3=x3
                    x2 = x4
                    x3 = x3
                    fx2 = fx4
                Else
                    x1 = x1 'x2=x2, x3=x4
                    x2 = x2
                    x3 = x4
                    fx2 = fx2
                End If
            Else
                If fx4 < fx2 Then
                    x1 = x1 'x2=x4, x3=x2
                    x3 = x2
                    x2 = x4
                    fx2 = fx4
                Else
                    x1 = x4 'x2=x2, x3=x3
                    x2 = x2
                    x3 = x3
                    fx2 = fx2
                End If
            End If
        End Sub


        ''' <summary>
        ''' Residual = sum over positive-weight sets of |S21fac(i)*w(i)*Sum_j q(j)/(r(i)-r_offset)^(j-1) -
        ''' S21(i)|^2, where w is InWeights column 2. The series term j = 1 is the constant q(1).
        ''' Any r(i) equal to r_offset makes a term divide by zero.
        ''' </summary>
        Public Function CalcResidualL2(ByVal NMeasurementSets As Integer, ByRef r_track As RealMatrix, ByVal r_offset As Double, ByVal k0 As Double, ByRef q As ComplexMatrix, ByRef S21 As ComplexMatrix, ByRef S21fac As ComplexMatrix, ByRef InWeights As RealMatrix) As Double
            Dim j As Complex = ImaginaryUnit
            Dim Residual As Double = 0.0
            Dim sum As Complex
            For i As Integer = 1 To NMeasurementSets
                ' Rows whose weight is zero, negative or NaN are skipped (any comparison with NaN
                ' is false), which matches the rows for which calcRDependentValues fills S21fac.
                If Not (InWeights.Element(i, 2) > 0) Then Continue For
                sum = 0 + j * 0
                For jj As Integer = 1 To q.NRows
                    ' Term jj is q(jj)/(r - r_offset)^(jj-1); for r - r_offset = 2 and q = {a, b,
                    ' c} the sum is a + b/2 + c/4.
                    sum += q.Element(jj, 1) * toComplex(1.0 / ((r_track.Element(i, 1) - r_offset) ^ (jj - 1)), 0)
                Next
                sum = sum * InWeights.Element(i, 2)
                Residual += modComplexFunctions.Abs(S21fac.Element(i, 1) * sum - S21.Element(i, 1)) ^ 2
            Next
            Return Residual
        End Function

        ''' <summary>
        ''' Golden-section search for the r_offset in [r_min, r_max] that minimizes CalcResidualL2.
        ''' Each trial offset needs calcRDependentValues before SeriesFit, because the fit's design
        ''' matrix is built from the S21fac just computed; the residual is then measured with the
        ''' new q. On return, q, S21fac, S11, S22, W and Residual all belong to the returned
        ''' r_offset. The search stops when the bracket half-width is at most dr or after maxNumits
        ''' trials.
        ''' </summary>
        Public Sub SeriesFitWithOffsetR(ByRef InWeights As RealMatrix, ByVal NMeasurementSets As Integer, ByVal paramIndex As Integer, ByVal freqIndex As Integer, ByVal r_min As Double, ByVal r_max As Double, ByVal dr As Double, ByRef q As ComplexMatrix, ByRef r_track As RealMatrix, ByVal k0 As Double, ByRef r_offset As Double, ByRef S11 As Complex, ByRef S21 As ComplexMatrix, ByRef S22 As Complex, ByVal Theta_x_AUT As Double, ByVal Theta_y_AUT As Double, ByVal PolarizationAngleAUT As Double, ByVal PolarizationAngleProbe As Double, ByVal BeamWidth_AUT_Rx As Double, ByVal BeamWidth_AUT_Ry As Double, ByVal BeamWidth_probe_Rx As Double, ByVal BeamWidth_probe_Ry As Double, ByVal Cable_phase_per_m As Double, ByRef W As Double, ByVal maxNumits As Integer, ByRef Residual As Double, ByRef S21fac As ComplexMatrix, ByRef sortIndicesGated() As Integer)
            Dim x1 As Double
            Dim x2 As Double
            Dim x3 As Double
            Dim x4 As Double
            ' Golden ratio, about 1.618.
            Dim phi As Double = (1 + Math.Sqrt(5)) / 2
            Dim resphi As Double
            Dim x2overlap As Double
            Dim dx As Double
            Dim fx2 As Double
            Dim fx4 As Double
            Dim count As Integer
            Dim maxReached As Boolean


            x1 = r_min
            x3 = r_max
            dx = x3 - x1
            ' resphi = dx*phi/(1+phi), about 0.618*dx, so x2 sits 0.382*dx above x1; for r_min = 1
            ' m and r_max = 2 m the first offset tried is 1.382 m.
            resphi = dx * phi / (1 + phi)
            x2overlap = dx - resphi
            x2 = x1 + x2overlap

            r_offset = x2

            calcRDependentValues(NMeasurementSets, InWeights, r_track, r_offset, freqIndex, r_min, r_max, k0, S11, S21, S22, Theta_x_AUT, Theta_y_AUT, PolarizationAngleAUT, PolarizationAngleProbe, _
                                  BeamWidth_AUT_Rx, BeamWidth_AUT_Ry, BeamWidth_probe_Rx, BeamWidth_probe_Ry, Cable_phase_per_m, W, S21fac, sortIndicesGated)
            SeriesFit(InWeights, r_track, NMeasurementSets, paramIndex, freqIndex, r_offset, q, S21, S21fac)
            fx2 = CalcResidualL2(NMeasurementSets, r_track, r_offset, k0, q, S21, S21fac, InWeights)
            Residual = fx2
            ' When r_min equals r_max, only the single fit above runs. Otherwise Residual is
            ' reassigned inside this branch.
            If r_min <> r_max Then
                count = 0
                ' Each trial shrinks the bracket by a factor of about 0.618, so for dx = 1 m and
                ' dr = 0.001 m about 13 trials are needed, unless maxNumits is smaller.
                While (x3 - x1) / 2.0 > dr And count < maxNumits
                    count += 1
                    x4 = chooseX4(x1, x2, x3)
                    r_offset = x4
                    calcRDependentValues(NMeasurementSets, InWeights, r_track, r_offset, freqIndex, r_min, r_max, k0, S11, S21, S22, Theta_x_AUT, Theta_y_AUT, PolarizationAngleAUT, PolarizationAngleProbe, _
                                        BeamWidth_AUT_Rx, BeamWidth_AUT_Ry, BeamWidth_probe_Rx, BeamWidth_probe_Ry, Cable_phase_per_m, W, S21fac, sortIndicesGated)
                    SeriesFit(InWeights, r_track, NMeasurementSets, paramIndex, freqIndex, r_offset, q, S21, S21fac)
                    fx4 = CalcResidualL2(NMeasurementSets, r_track, r_offset, k0, q, S21, S21fac, InWeights)
                    updateXVals(x1, x2, x3, x4, fx2, fx4)
                End While

                'Select last three x input values and fits
                r_offset = (x3 + x1) / 2.0
                ' The final offset is the bracket midpoint rather than x2, so the model and fit
                ' are recomputed there; otherwise q and S21fac would still hold the last trial x4,
                ' which may be the rejected point.
                calcRDependentValues(NMeasurementSets, InWeights, r_track, r_offset, freqIndex, r_min, r_max, k0, S11, S21, S22, Theta_x_AUT, Theta_y_AUT, PolarizationAngleAUT, PolarizationAngleProbe, _
                                       BeamWidth_AUT_Rx, BeamWidth_AUT_Ry, BeamWidth_probe_Rx, BeamWidth_probe_Ry, Cable_phase_per_m, W, S21fac, sortIndicesGated)
                SeriesFit(InWeights, r_track, NMeasurementSets, paramIndex, freqIndex, r_offset, q, S21, S21fac)
                Residual = CalcResidualL2(NMeasurementSets, r_track, r_offset, k0, q, S21, S21fac, InWeights)

            End If

        End Sub

        ''' <summary>
        ''' Builds a design matrix whose column i is S21fac/(r - r_offset)^(i-1), for i = 1 to
        ''' paramIndex, and passes it with the targets, weights and q to LinearFit. CalcResidualL2
        ''' later reads q as the coefficients of these same columns, so paramIndex is the number of
        ''' series terms.
        ''' </summary>
        Public Sub SeriesFit(ByRef InWeights As RealMatrix, ByRef r_track As RealMatrix, ByVal NMeasurementSets As Integer, ByVal paramIndex As Integer, ByVal freqIndex As Integer, ByVal r_offset As Double, ByRef q As ComplexMatrix, ByRef S21 As ComplexMatrix, ByRef S21fac As ComplexMatrix)

            Dim weights As RealMatrix = New RealMatrix(NMeasurementSets, 3)
            Dim S21Sq As ComplexMatrix = New ComplexMatrix(NMeasurementSets, 1)
            Dim S21facSq As ComplexMatrix = New ComplexMatrix(NMeasurementSets, 1)
            Dim rPowerMatrix As ComplexMatrix
            ' Selections above Magangcut are power fits: targets and model factors become |S21|^2
            ' and |S21fac|^2, held as complex values, and only weight columns 1 and 2 are copied,
            ' so column 3 stays as created.
            If myPullDownSelection1 > Me.Magangcut Then
                For i = 1 To NMeasurementSets
                    weights.Element(i, 1) = InWeights.Element(i, 1)
                    weights.Element(i, 2) = InWeights.Element(i, 2)
                    S21Sq.Element(i, 1) = modComplexFunctions.Abs(S21.Element(i, 1)) ^ 2
                    S21facSq.Element(i, 1) = modComplexFunctions.Abs(S21fac.Element(i, 1)) ^ 2
                Next
            Else
                weights = InWeights.Clone
                S21Sq = S21.Clone
                S21facSq = S21fac.Clone
            End If
            rPowerMatrix = New ComplexMatrix(NMeasurementSets, paramIndex)
            For i = 1 To paramIndex
                For f = 1 To NMeasurementSets
                    ' Example: with r - r_offset = 0.5 m and S21fac = 1, columns 1 to 3 hold 1, 2
                    ' and 4.
                    rPowerMatrix.Element(f, i) = S21facSq.Element(f, 1) * toComplex(1.0 / ((r_track.Element(f, 1) - r_offset) ^ (i - 1)), 0)
                Next
            Next

            LinearFit(q, S21Sq, rPowerMatrix, weights)

        End Sub

        ''' <summary>
        ''' For every row with positive weight, computes the model factor S21fac from the separation
        ''' measured from the trial r_offset, and accumulates r-weighted sums of S11 and S22 with
        ''' their total weight in W. Row i reads positions and S-parameters from record
        ''' sortIndicesGated(i), so that array must already hold the gating order. S11, S22 and W
        ''' are reset first, so each call reflects only the current r_offset; S21fac rows with
        ''' non-positive weight keep their earlier values.
        ''' </summary>
        Public Sub calcRDependentValues(ByVal NMeasurementSets As Integer, ByRef InWeights As RealMatrix, ByRef r_track As RealMatrix, ByVal r_offset As Double, ByVal f As Integer, ByRef r_min As Double, ByRef r_max As Double, ByVal k0 As Double, ByRef S11 As Complex, ByRef S21 As ComplexMatrix, ByRef S22 As Complex, _
                                        ByVal Theta_x_AUT As Double, ByVal Theta_y_AUT As Double, ByVal PolarizationAngleAUT As Double, ByVal PolarizationAngleProbe As Double, ByVal BeamWidth_AUT_Rx As Double, ByVal BeamWidth_AUT_Ry As Double, ByVal BeamWidth_probe_Rx As Double, ByVal BeamWidth_probe_Ry As Double, ByVal Cable_phase_per_m As Double, ByRef W As Double, ByRef S21fac As ComplexMatrix, ByRef sortIndicesGated() As Integer)
            Dim j As Complex = ImaginaryUnit

            Dim r As Double
            Dim imag As Complex = 0 + j * 1
            'Exp(-j*k0*r)/k0*r
            Dim EphiOverr As Complex
            'calculate theta for each antenna in Rx and Ry directions
            Dim ThetaProbeRx As Double
            Dim ThetaProbeRy As Double
            Dim ThetaAUTRx As Double
            Dim ThetaAUTRy As Double
            'Shift theta from antenna alignment direction
            Dim DeltaThetaAUTRx As Double
            Dim DeltaThetaAUTRy As Double
            Dim DeltaThetaProbeRx As Double
            Dim DeltaThetaProbeRy As Double
            'calculate Pointing error TermThetaRy and TermThetaRx, Term DPhi phase offset and polarization angle error factor
            Dim DPhi As Double
            'Apply 3dB beamwidth factors
            Dim BeamWalk_RxTerm As Double
            Dim BeamWalk_RyTerm As Double
            Dim CosD2PolAngle As Double
            Dim CableTerm As Double
            Dim CableTerm_real As Double
            Dim CableTerm_imag As Double
            Dim CableFlexComplex As Complex
            Dim index As Integer

            S11 = 0.0
            S22 = 0.0
            W = 0.0
            For i = 1 To NMeasurementSets
                'This rank array sortIndicesGated() gets filled while gating data
                index = sortIndicesGated(i)

                If InWeights.Element(i, 2) > 0 Then  'Omit NaN line
                    ' Columns 2 to 4 of the position record at frequency row f are the three
                    ' coordinates; r is their Euclidean length before the offset is removed.
                    r = Math.Sqrt(AntennaPositions(index).Element(f, 2) ^ 2 + AntennaPositions(index).Element(f, 3) ^ 2 + AntennaPositions(index).Element(f, 4) ^ 2)
                    r = r - r_offset
                    ' Spherical-wave factor exp(-j*k0*r)/r using the shifted r; a shifted r of
                    ' exactly zero gives a zero divisor.
                    EphiOverr = modComplexFunctions.Exp(-imag * k0 * r) / (r)


                    ' The angles use the shifted r, so each ratio must stay within [-1, 1];
                    ' otherwise Asin returns NaN.
                    ThetaProbeRx = -Asin(AntennaPositions(index).Element(f, 3) / r) 'Asin gives a result in radians
                    ThetaProbeRy = +Asin(AntennaPositions(index).Element(f, 2) / r) 'Asin gives a result in radians


                    ThetaAUTRx = ThetaProbeRx 'The probe is centered and facing the AUT
                    ThetaAUTRy = -ThetaProbeRy 'the probe is centered and facing the AUT

                    'Shift theta from antenna alignment direction
                    DeltaThetaAUTRx = ThetaAUTRx - (Theta_x_AUT * [Math].PI / 180) 'possible pointing error
                    DeltaThetaAUTRy = (-Theta_y_AUT * [Math].PI / 180) - ThetaAUTRy 'possible pointing error
                    ' Column 5 is the probe rotation about x in degrees, shifted by 180 toward
                    ' zero so that it is measured from the orientation facing the AUT. Example:
                    ' 179 gives -1 degree and -179 gives +1 degree, about -0.01745 and +0.01745
                    ' rad.
                    If AntennaPositions(index).Element(f, 5) >= 0 Then 'Angle is between 0 and 180
                        DeltaThetaProbeRx = ((AntennaPositions(index).Element(f, 5) - 180) * [Math].PI / 180) - ThetaProbeRx
                    Else 'Angle is between 0 and -180
                        DeltaThetaProbeRx = ((AntennaPositions(index).Element(f, 5) + 180) * [Math].PI / 180) - ThetaProbeRx
                    End If
                    ' Column 6 is the probe rotation about y in degrees; it is converted to
                    ' radians without a 180 shift.
                    DeltaThetaProbeRy = (AntennaPositions(index).Element(f, 6) * [Math].PI / 180) - ThetaProbeRy
                    'Polarization angle error issues.  Since phase is defined in terms of VV VH -VH and VV the phase compoensation
                    'of the antennas is completely determined by the E plane alignment
                    'the extra 180 degree phase rotation for antennas at 180 is automically incorporated into this term
                    If AntennaPositions(index).Element(f, 7) >= 0 Then  '0 to 180
                        ' Column 7 is shifted toward zero the same way and added to both
                        ' polarization offsets; for example, AUT 1, column 7 at 178 and probe 1
                        ' give DPhi = 1 - 2 + 1 = 0 degrees, so the cosine factor is 1.
                        DPhi = (PolarizationAngleAUT * [Math].PI / 180) + ((AntennaPositions(index).Element(f, 7) - 180) * [Math].PI / 180) + (PolarizationAngleProbe * [Math].PI / 180)
                    Else  '0 to -180
                        DPhi = (PolarizationAngleAUT * [Math].PI / 180) + ((AntennaPositions(index).Element(f, 7) + 180) * [Math].PI / 180) + (PolarizationAngleProbe * [Math].PI / 180)
                    End If

                    'Apply 3dB beamwidth factors.  These simply attenuate the radiation intensity assuming a
                    'symetric Gaussian expression:
                    'powerFactor=Exp[(-DeltaTheta_x^2)/(-1.0/(4.0*Log(.5)))*(BeamWidth_x*Pi/180)^2]
                    Dim AntFact3dB As Double = -1.0 / (4.0 * [Math].Log(0.5))
                    ' Each BeamWalk term multiplies the AUT and probe power factors for one axis.
                    BeamWalk_RxTerm = [Math].Exp(-(DeltaThetaAUTRx ^ 2) / (AntFact3dB * ((BeamWidth_AUT_Rx * [Math].PI / 180) ^ 2))) * [Math].Exp(-(DeltaThetaProbeRx ^ 2) / (AntFact3dB * ((BeamWidth_probe_Rx * [Math].PI / 180) ^ 2)))

                    BeamWalk_RyTerm = [Math].Exp(-(DeltaThetaAUTRy ^ 2) / (AntFact3dB * ((BeamWidth_AUT_Ry * [Math].PI / 180) ^ 2))) * [Math].Exp(-(DeltaThetaProbeRy ^ 2) / (AntFact3dB * ((BeamWidth_probe_Ry * [Math].PI / 180) ^ 2)))

                    CosD2PolAngle = [Math].Cos(DPhi)
                    CableTerm = r * Cable_phase_per_m
                    CableTerm_real = [Math].Cos(CableTerm)
                    CableTerm_imag = [Math].Sin(CableTerm)
                    CableFlexComplex = CableTerm_real + j * CableTerm_imag
                    ' The square root turns the product of power factors into a field-amplitude
                    ' factor. Dividing by exp(j*r*Cable_phase_per_m) subtracts the cable-flex
                    ' phase; for example, 0.1 rad/m at r = 2 m takes 0.2 rad off the phase.
                    S21fac.Element(i, 1) = (EphiOverr * CosD2PolAngle * Math.Sqrt(BeamWalk_RxTerm * BeamWalk_RyTerm)) / CableFlexComplex

                    ' Columns 6/7 and 8/9 are read as real and imaginary parts; each value is
                    ' weighted by the shifted r, and W totals those weights.
                    S11 += toComplex(SParametersE(index).Element(f, 6), SParametersE(index).Element(f, 7)) * r
                    S22 += toComplex(SParametersE(index).Element(f, 8), SParametersE(index).Element(f, 9)) * r
                    W += r
                End If
            Next

        End Sub
        ''' <summary>
        ''' Fills r_track with the unshifted separation of every positive-weight row and finds r_min
        ''' and r_max among those rows. The first valid row seeds both values, so the incoming
        ''' values survive only when no row has positive weight. Unlike calcRDependentValues, this
        ''' routine indexes the position and S-parameter records directly by i, without the gating
        ''' order.
        ''' </summary>
        Public Sub setupRAndS21(ByVal NMeasurementSets As Integer, ByRef InWeights As RealMatrix, ByRef r_track As RealMatrix, ByVal f As Integer, ByRef r_min As Double, ByRef r_max As Double, ByRef S21 As ComplexMatrix)
            Dim r As Double
            Dim rSeeded As Boolean = False
            'first generate r_track list, r_min,r_max

            For i = 1 To NMeasurementSets
                If InWeights.Element(i, 2) > 0 Then  'Omits a weight of NaN from s21vsf.parameter
                    r = Math.sqrt(AntennaPositions(i).Element(f, 2) ^ 2 + AntennaPositions(i).Element(f, 3) ^ 2 + AntennaPositions(i).Element(f, 4) ^ 2)

                    r_track.Element(i, 1) = r
                    If Not rSeeded Then
                        r_min = r
                        r_max = r
                        rSeeded = True
                    End If
                    If r > r_max Then
                        r_max = r
                    End If
                    If r < r_min Then
                        r_min = r
                    End If

                    ' S21 is the mean of the complex values in columns 2/3 and 4/5; for example,
                    ' 0.2+0.1j and 0.4+0.3j give 0.3+0.2j.
                    S21.Element(i, 1) = toComplex(0.5 * (SParametersE(i).Element(f, 2) + SParametersE(i).Element(f, 4)), 0.5 * (SParametersE(i).Element(f, 3) + SParametersE(i).Element(f, 5)))
                End If
            Next

        End Sub


    End Class
#End Region
End Module
