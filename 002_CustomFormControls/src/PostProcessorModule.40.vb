' Turns repeated electro-optic scan records and their calibration scans into a calibrated,
' mismatch-corrected complex voltage response at each requested frequency. SolveEOS does the whole
' job in one pass. It averages repeated rows and scales the time axes, removes baseline offsets
' and normalizes by the calibration column, dark current and a chopper duty factor. It then fits
' calibration models by least squares and moves the top and bottom branches to the frequency grid,
' where they are phase-linearized and summed. Finally it de-embeds the sum with S-parameters,
' divides out autocorrelation and probe-tip responses, and returns frequency, real and imaginary
' columns. The class fields myPullDownSelection1 and myPullDownSelection2 choose between
' alternative branches, and the ByRef scan, calibration and autocorrelation matrices are replaced
' or rescaled in place, so callers see the processed data afterwards.
Imports System.Math
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Partial Public Module PostProcessorModule

    Partial Public Class Post_EOS
        Implements ICloneable

        ''' <summary>
        ''' Every matrix column convention used below is positional: column 1 is the time axis,
        ''' column 2 the lock-in signal, column 10 the value the signal is divided by and column 11
        ''' a per-row regressor. Frequencies sets the length of every frequency-domain vector, so
        ''' ProbeHeadS, CPWResSPar and PDSparams must line up with it row for row after the extra
        ''' first row is stacked on.
        ''' </summary>
        Private Function SolveEOS(ByRef EOSScanTop As RealMatrix, _
                            ByRef EOSScanBot As RealMatrix, _
                            ByVal RSense As Double, _
                            ByVal DarkCurrentValue As Double, _
                            ByVal MaxPhaseLin As Double, _
                            ByVal EOS_Offset_Error As Double, _
                            ByVal LaserRepRate As Double, _
                            ByVal EOSScanDeltaTime As Double, _
                            ByVal CPWResDCRes As Double, _
                            ByVal RProbeDC As Double, _
                            ByVal RCableShort As Double, _
                            ByVal RShort As Double, _
                            ByVal StageAlignmentAngleRadians As Double, _
                            ByRef Frequencies As RealMatrix, _
                            ByRef ChopperWaveform As RealMatrix, _
                            ByRef EOSCalTop As RealMatrix, _
                            ByRef EOSCalBot As RealMatrix, _
                            ByRef EOSCalTopReduced As RealMatrix, _
                            ByRef EOSCalBotReduced As RealMatrix, _
                            ByVal ProbeHeadS As RealMatrix, _
                            ByRef CPWResSPar As RealMatrix, _
                            ByRef PDSparams As RealMatrix, _
                            ByRef AutoCorBeforeTimeData As RealMatrix, _
                            ByRef AutoCorAfterTimeData As RealMatrix, _
                            ByVal CPWCenterWidth As Double, _
                            ByRef ImpulseResponseMag As RealMatrix, _
                            ByRef ImpulseResponsePhase As RealMatrix, _
                            ByVal AutocorScale As Double, _
                            ByVal DivAutocor As Double, _
                            ByVal GeneratePlots As Boolean) As RealMatrix

            ' In this mode the reduced calibration set is a copy of the full set with its signal
            ' and column-11 values zeroed. The later normalization then uses the cubic-in-time
            ' model, which does not read column 11 of the scan.
            If myPullDownSelection1 <= 0 Then
                '-----------Fill reduced-data matrices to original form with noise used in calibration scan
                EOSCalTopReduced.Fill(EOSCalTop)
                EOSCalBotReduced.Fill(EOSCalBot)

                ' The loop is bounded by EOSCalTop's row count, so both reduced matrices must have
                ' at least that many rows after the fill.
                For I As Integer = 1 To EOSCalTop.NRows
                    EOSCalTopReduced(I, 2) = 0
                    EOSCalTopReduced(I, 11) = 0
                    EOSCalBotReduced(I, 2) = 0
                    EOSCalBotReduced(I, 11) = 0
                Next
            End If

            '-------Data averaging-------
            EOSScanTop = CompressRepeats(EOSScanTop)
            ' Each result is assigned back to the ByRef argument, so later steps and the caller
            ' see the averaged matrices, not the originals.
            EOSScanBot = CompressRepeats(EOSScanBot)
            EOSCalTop = CompressRepeats(EOSCalTop)
            EOSCalBot = CompressRepeats(EOSCalBot)
            EOSCalTopReduced = CompressRepeats(EOSCalTopReduced)
            EOSCalBotReduced = CompressRepeats(EOSCalBotReduced)

            '===Convert times to nanoseconds
            EOSScanTop.Vector(1) = (1 / 1000) * EOSScanTop.Vector(1)
            EOSScanBot.Vector(1) = (1 / 1000) * EOSScanBot.Vector(1)
            EOSCalTop.Vector(1) = (1 / 1000) * EOSCalTop.Vector(1)
            EOSCalBot.Vector(1) = (1 / 1000) * EOSCalBot.Vector(1)
            EOSCalTopReduced.Vector(1) = (1 / 1000) * EOSCalTopReduced.Vector(1)
            EOSCalBotReduced.Vector(1) = (1 / 1000) * EOSCalBotReduced.Vector(1)

            '===Normalize and set offsets to zero
            Dim TopRawVect As New RealMatrix(EOSScanTop.NRows, 1)
            Dim BotRawVect As New RealMatrix(EOSScanBot.NRows, 1)

            ' Assigning the extracted column replaces the freshly allocated vectors, so only the
            ' signal column is carried forward from here.
            TopRawVect = EOSScanTop.Vector(2)
            BotRawVect = EOSScanBot.Vector(2)
            ''Now set offsets to zero by taking the first part of the scan with max amplitude

            Dim NStat As Integer = 0
            Dim maxVal As Double = 0
            ' Finds the index of the largest absolute top-branch value; with the strict comparison
            ' a tie keeps the earliest index. The bottom branch reuses this same index rather than
            ' searching its own peak.
            For N = 1 To TopRawVect.NRows
                If Math.Abs(TopRawVect(N, 1)) > maxVal Then
                    NStat = N
                    maxVal = Math.Abs(TopRawVect(N, 1))
                End If
            Next

            ' NStat is an Integer, so the Double 2*NStat/3 is rounded on assignment. A peak at row
            ' 10 gives 6.67, stored as 7, and a peak at row 1 gives 1. Only the samples before two
            ' thirds of the peak position feed the baseline average.
            NStat = (2 * NStat / 3)
            ' The warning only informs; processing continues with the small sample count.
            If NStat < 5 Then MsgBox("Warning: NStat = " & NStat.ToString, MsgBoxStyle.Information, "EOS Calibration")
            '------Calculate offsets for both pos and neg branches
            Dim TopOffset As Double = 0
            Dim BotOffset As Double = 0
            For I = 1 To NStat
                TopOffset = TopOffset + TopRawVect(I, 1)
                BotOffset = BotOffset + BotRawVect(I, 1)
            Next
            ' The offsets are plain means of the first NStat samples of each branch.
            TopOffset /= NStat
            BotOffset /= NStat

            '------Apply offset errors if necessary
            For I = 1 To TopRawVect.NRows
                ' EOS_Offset_Error scales how much of the measured baseline is removed. With a
                ' mean of 0.02 and a factor of 1, every sample drops by 0.02; a factor of 0 leaves
                ' the data unchanged.
                TopRawVect(I, 1) = TopRawVect(I, 1) - EOS_Offset_Error * TopOffset
                BotRawVect(I, 1) = BotRawVect(I, 1) - EOS_Offset_Error * BotOffset
            Next

            '-------Show the effect of averaging on the scan data------------

            If GeneratePlots = True Then
                ' These arrays hold only the NStat samples used for the baseline, so that region
                ' can be overlaid on the full traces.
                Dim DisplayBackgroundReduction As New RealMatrix(NStat, 1)
                Dim DisplayBackgroundReductionTime As New RealMatrix(NStat, 1)
                Dim TestPlot As New Plot("Time (ns)", "Lockin voltage (V)", "Offset Determination Region (0 - " & EOSScanTop.Element(NStat, 1).ToString & " ns)")
                TestPlot.AddCurve(EOSScanTop.Vector(1), TopRawVect, "Top")
                ' The bottom branch is drawn negated here and in the later plots, so the two
                ' branches appear on the same side of the axis.
                TestPlot.AddCurve(EOSScanBot.Vector(1), -BotRawVect, "Bottom")
                For I = 1 To NStat

                    ' Adding the offset back recovers the pre-subtraction values exactly only when
                    ' EOS_Offset_Error is 1.
                    DisplayBackgroundReduction(I, 1) = TopRawVect(I, 1) + TopOffset
                    DisplayBackgroundReductionTime(I, 1) = EOSScanTop(I, 1)

                Next I
                TestPlot.AddCurve(DisplayBackgroundReductionTime, DisplayBackgroundReduction, "Used for top offset")
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                For I = 1 To NStat
                    DisplayBackgroundReduction(I, 1) = BotRawVect(I, 1) + BotOffset
                Next I
                TestPlot.AddCurve(DisplayBackgroundReductionTime, -DisplayBackgroundReduction, "Used for bottom offset")
                TestPlot.Show()
            End If

            '''''''''''''''''''''''''''''''''''
            '-----Get chopper waveform-------
            Dim ChopperWaveformHalfHeight As Double = 0
            ' The threshold is half of the waveform's maximum sample; crossings of this level mark
            ' the edges used to isolate one chopper period.
            For R = 1 To ChopperWaveform.NRows
                If ChopperWaveform(R, 1) > ChopperWaveformHalfHeight Then
                    ChopperWaveformHalfHeight = ChopperWaveform(R, 1)
                End If
            Next
            ChopperWaveformHalfHeight = ChopperWaveformHalfHeight / 2

            Dim MultPon = 1
            ' MultPon flips the sign of both sides of each comparison. The same three search loops
            ' then work whether the waveform starts above or below the threshold.
            If ChopperWaveform(1, 1) < ChopperWaveformHalfHeight Then MultPon = -1

            Dim ChopperWaveformStart As Integer = 1
            Dim ChopperWaveformEnd As Integer = ChopperWaveform.NRows
            ' The start index walks forward until the first crossing of the threshold away from
            ' the starting level.
            Do While MultPon * ChopperWaveform(ChopperWaveformStart, 1) > MultPon * ChopperWaveformHalfHeight
                ChopperWaveformStart = ChopperWaveformStart + 1
            Loop
            ' Jumping 5 samples past each crossing means a sample still sitting near the edge
            ' cannot satisfy the next search at once. The end search finds the opposite crossing,
            ' then the next crossing back in the original direction, giving one full period.
            ChopperWaveformEnd = ChopperWaveformStart + 5
            Do While MultPon * ChopperWaveform(ChopperWaveformEnd, 1) < MultPon * ChopperWaveformHalfHeight
                ChopperWaveformEnd = ChopperWaveformEnd + 1
            Loop
            ChopperWaveformEnd = ChopperWaveformEnd + 5
            ' Only this last search is bounded by the row count. If no closing edge exists, the
            ' window runs to the final row, which the plot section reports as a missing full
            ' cycle.
            Do While MultPon * ChopperWaveform(ChopperWaveformEnd, 1) > MultPon * ChopperWaveformHalfHeight And ChopperWaveformEnd < ChopperWaveform.NRows
                ChopperWaveformEnd = ChopperWaveformEnd + 1
            Loop

            ' The sample count is inclusive of both ends; for example, start 12 and end 111 give
            ' 100 points.
            Dim chopperpts As Integer = ChopperWaveformEnd + 1 - ChopperWaveformStart


            '''''''''''''''''''''''''''
            '----Chopper waveform demod----
            Dim ChopperRe As Double = 0
            Dim ChopperIm1 As Double = 0
            Dim ChopperIm2 As Double = 0
            For I = ChopperWaveformStart To ChopperWaveformEnd
                ChopperRe = ChopperRe + ChopperWaveform(I, 1)
                ' ChopperRe is the DC sum over the period, and ChopperIm1 and ChopperIm2 are the
                ' cosine and sine sums at one cycle per window, the first Fourier harmonic.
                ChopperIm1 = ChopperIm1 + ChopperWaveform(I, 1) * Math.Cos(2 * Math.PI * (I - ChopperWaveformStart) / chopperpts)
                ChopperIm2 = ChopperIm2 + ChopperWaveform(I, 1) * Math.Sin(2 * Math.PI * (I - ChopperWaveformStart) / chopperpts)
            Next

            ' The factor is the DC magnitude over the first-harmonic magnitude, divided by the
            ' square root of 2. For an ideal 0-to-1 square wave of N samples, the DC sum is N/2
            ' and the fundamental magnitude is N/π, giving (π/2)/√2 ≈ 1.11.
            Dim ChopperFact As Double = Math.Abs(ChopperRe) / modComplexFunctions.Abs(toComplex(ChopperIm1, ChopperIm2)) / Math.sqrt(2)
            If GeneratePlots = True Then
                ' This full-cycle check runs only when plots are requested; without plots, the
                ' chopper factor is used with no warning.
                If ChopperWaveformEnd >= ChopperWaveform.NRows Then MsgBox("Warning: Could not find a full cycle in chopper waveform!", MsgBoxStyle.Information, "PostProcessorModule:Post_EOS:SolveEOS")
                Dim DisplayChopperWaveform As New RealMatrix(chopperpts, 1)
                Dim DisplayChopperWaveformTime As New RealMatrix(chopperpts, 1)
                For I = ChopperWaveformStart To ChopperWaveformEnd
                    DisplayChopperWaveform(I - ChopperWaveformStart + 1, 1) = ChopperWaveform(I, 1)
                    ' The x axis of this plot is the raw sample index, not a time.
                    DisplayChopperWaveformTime(I - ChopperWaveformStart + 1, 1) = I
                Next
                Dim TestPlot As New Plot("Index", "Chopper waveform", "Chopper factor = " & ChopperFact.ToString)
                TestPlot.AddCurve(DisplayChopperWaveformTime, DisplayChopperWaveform, "Selected portion")
                TestPlot.Show()
            End If

            ''''''''''''''''''''''''''''''''''''''''''''
            '-------Calibrate with calibration data-----
            Dim RefVolt As Double = 0

            For I = 1 To EOSScanTop.NRows

                '===Normalize to the calibration voltage
                TopRawVect(I, 1) = TopRawVect(I, 1) / (Math.Abs(EOSScanTop(I, 10)) - Math.Abs(DarkCurrentValue))
                BotRawVect(I, 1) = BotRawVect(I, 1) / (Math.Abs(EOSScanBot(I, 10)) - Math.Abs(DarkCurrentValue))

                '----Convert to total current (from amp)----
                TopRawVect(I, 1) = TopRawVect(I, 1) * (RSense * LaserRepRate * 1000 ^ 3)
                BotRawVect(I, 1) = BotRawVect(I, 1) * (RSense * LaserRepRate * 1000 ^ 3)

                '===Normalize to chopper factor
                TopRawVect(I, 1) = TopRawVect(I, 1) * ChopperFact
                BotRawVect(I, 1) = BotRawVect(I, 1) * ChopperFact

                '----Get max amplitude to scale y-axis----
                If Math.Abs(TopRawVect(I, 1)) > RefVolt Then RefVolt = Math.Abs(TopRawVect(I, 1))

            Next

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Transformation of scan data to equalize probe positions

            Dim EOSScanTopCorr As New RealMatrix(EOSScanTop.NRows, 1)
            Dim EOSScanBotCorr As New RealMatrix(EOSScanTop.NRows, 1)


            ' Only the last assignments to each corrected axis stand. Each becomes t * 1.0002764 *
            ' cos(angle) + EOSScanDeltaTime; for example, t = 10, angle 0 and delta 0.1 give
            ' 10.102764. Both axes are built from the top scan's times, so the two corrected axes
            ' are identical.
            For I = 1 To EOSScanTop.NRows
                EOSScanTopCorr(I, 1) = 1.0002764 * EOSScanTop(I, 1)
                EOSScanBotCorr(I, 1) = EOSScanTopCorr(I, 1)
                EOSScanTopCorr(I, 1) = 1.0002764 * System.Math.Cos(StageAlignmentAngleRadians) * EOSScanTop(I, 1)
                EOSScanBotCorr(I, 1) = EOSScanTopCorr(I, 1)
                EOSScanTopCorr(I, 1) += EOSScanDeltaTime
                EOSScanBotCorr(I, 1) += EOSScanDeltaTime
            Next

            If GeneratePlots = True Then
                Dim TestPlot As New Plot("Time (ns)", "Lockin response (V/A)", "Raw lockin measurements")
                TestPlot.AddCurve(EOSScanTop.Vector(1), TopRawVect, "Top: Raw times")
                TestPlot.AddCurve(EOSScanTopCorr, TopRawVect, "Top: Adjusted times")
                TestPlot.AddCurve(EOSScanBot.Vector(1), -BotRawVect, "Bot: Raw times")
                TestPlot.AddCurve(EOSScanBotCorr, -BotRawVect, "Bot: Adjusted times")
                TestPlot.Show()
            End If
            '========CALIBRATION SECTION
            '================================

            Dim TopCalRefVect As New RealMatrix(EOSCalTop.NRows, 1) 'This is the in-situ calibration voltage
            Dim BotCalRefVect As New RealMatrix(EOSCalTop.NRows, 1) 'This is the in-situ calibration voltage
            Dim TopCalRefVectReduced As New RealMatrix(EOSCalTop.NRows, 1) 'This is the in-situ calibration voltage
            Dim BotCalRefVectReduced As New RealMatrix(EOSCalTop.NRows, 1) 'This is the in-situ calibration voltage

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim OD1kHz As Double = CPWResDCRes + RProbeDC + (RCableShort - RShort)
            OD1kHz = OD1kHz / CPWResDCRes
            ' Each reference is the calibration signal divided element by element by its column-10
            ' value, then scaled by that ratio.
            TopCalRefVect = OD1kHz * DivideElementByElement(EOSCalTop.Vector(2), EOSCalTop.Vector(10))
            TopCalRefVectReduced = OD1kHz * DivideElementByElement(EOSCalTopReduced.Vector(2), EOSCalTopReduced.Vector(10))
            BotCalRefVect = OD1kHz * DivideElementByElement(EOSCalBot.Vector(2), EOSCalBot.Vector(10))
            BotCalRefVectReduced = OD1kHz * DivideElementByElement(EOSCalBotReduced.Vector(2), EOSCalBotReduced.Vector(10))


            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Dim MATRIXCalSave As New RealMatrix(2 * EOSCalTop.NRows, 3)

            Dim FitErrorEst As Double

            Dim xmatrix As New RealMatrix(3, 3)

            Dim ymatrix As New RealMatrix(3, 1)

            Dim zmatrix As New RealMatrix(3, 1)

            ' VB array bounds are upper indices, so these index arrays hold 4 and 5 elements for
            ' the 3×3 and 4×4 systems.
            Dim IndxTopVect As Integer() = New Integer(3) {}

            ' The cubic design uses only the calibration time axis: [1, t, t², t³] per row.
            Dim TiltFactsTopVect As New RealMatrix(EOSCalTop.NRows, 4)

            Dim TiltFacts4bTopVect As New RealMatrix(4, 4)


            Dim xmatrix4bTopVect As New RealMatrix(4, 1)
            Dim ymatrix4bTopVect As New RealMatrix(4, 1)

            Dim IndxTopVect4b As Integer() = New Integer(4) {}



            ' The first pass builds the top-branch designs; the second pass below refills the same
            ' matrices for the bottom branch.
            For J = 1 To EOSCalTop.NRows

                'Case 1: Top measurement compared with top measurement and reduced top measurement

                MATRIXCalSave(J, 1) = 1
                MATRIXCalSave(J, 2) = EOSCalTop(J, 11)
                MATRIXCalSave(J, 3) = EOSCalTop(J, 1) * EOSCalTop(J, 11)

                MATRIXCalSave(J + EOSCalTop.NRows, 1) = 1

                MATRIXCalSave(J + EOSCalTop.NRows, 2) = EOSCalTopReduced(J, 11)

                MATRIXCalSave(J + EOSCalTop.NRows, 3) = EOSCalTop(J, 1) * EOSCalTopReduced(J, 11)

                '==========Case 4b: polynomial tilt factors over time'

                TiltFactsTopVect(J, 1) = 1
                TiltFactsTopVect(J, 2) = EOSCalTop(J, 1)
                TiltFactsTopVect(J, 3) = EOSCalTop(J, 1) ^ 2
                TiltFactsTopVect(J, 4) = EOSCalTop(J, 1) ^ 3
            Next

            ' The least squares is solved through the normal equations, AᵀA and Aᵀy. Here y is the
            ' full top reference stacked above the reduced one, and the cubic fit uses only the
            ' full top reference.
            xmatrix = Transpose(MATRIXCalSave) * MATRIXCalSave
            ymatrix = Transpose(MATRIXCalSave) * Stack(TopCalRefVect, TopCalRefVectReduced)

            TiltFacts4bTopVect = Transpose(TiltFactsTopVect) * TiltFactsTopVect
            xmatrix4bTopVect = Transpose(TiltFactsTopVect) * TopCalRefVect
            ''//  Defines the lu decomposition used to solve for coefficients.
            LuDecomposeReal(xmatrix, IndxTopVect, FitErrorEst)
            LuDecomposeReal(TiltFacts4bTopVect, IndxTopVect4b, FitErrorEst)
            ''//Solves for the coefficients to be stored in y.
            LuBackSubstituteReal(xmatrix, IndxTopVect, ymatrix)
            LuBackSubstituteReal(TiltFacts4bTopVect, IndxTopVect4b, xmatrix4bTopVect)

            ' Bottom-branch fits still take their time terms from EOSCalTop, so both branches are
            ' fitted on the top calibration time axis. The cubic design rows come out the same as
            ' in the first pass.
            For J = 1 To EOSCalTop.NRows

                MATRIXCalSave(J, 1) = 1
                MATRIXCalSave(J, 2) = EOSCalBot(J, 11)
                MATRIXCalSave(J, 3) = EOSCalTop(J, 1) * EOSCalBot(J, 11)

                MATRIXCalSave(J + EOSCalTop.NRows, 1) = 1
                MATRIXCalSave(J + EOSCalTop.NRows, 2) = EOSCalBotReduced(J, 11)
                MATRIXCalSave(J + EOSCalTop.NRows, 3) = EOSCalTop(J, 1) * EOSCalBotReduced(J, 11)

                TiltFactsTopVect(J, 1) = 1
                TiltFactsTopVect(J, 2) = EOSCalTop(J, 1)
                TiltFactsTopVect(J, 3) = EOSCalTop(J, 1) ^ 2
                TiltFactsTopVect(J, 4) = EOSCalTop(J, 1) ^ 3
            Next

            ''//Defines the cross product of the matrix you just made with itself. THIS IS THE ACTUAL XMATRIX
            xmatrix = Transpose(MATRIXCalSave) * MATRIXCalSave
            ''//Defines the cross product of the matrix you just made with the array of *reference* voltages. THIS IS THE ACTUAL YMATRIX
            zmatrix = Transpose(MATRIXCalSave) * Stack(BotCalRefVect, BotCalRefVectReduced)

            ''//Next add calibration coefficient definition.
            TiltFacts4bTopVect = Transpose(TiltFactsTopVect) * TiltFactsTopVect
            ' After the solve, ymatrix4bTopVect holds the bottom branch's cubic coefficients and
            ' xmatrix4bTopVect the top branch's. Likewise, ymatrix and zmatrix hold the top and
            ' bottom three-term coefficients.
            ymatrix4bTopVect = Transpose(TiltFactsTopVect) * BotCalRefVect
            ''//  Defines the lu decomposition used to solve for coefficients.

            LuDecomposeReal(xmatrix, IndxTopVect, FitErrorEst)
            LuDecomposeReal(TiltFacts4bTopVect, IndxTopVect4b, FitErrorEst)
            ''//Solves for the coefficients to be stored in z.

            LuBackSubstituteReal(xmatrix, IndxTopVect, zmatrix)
            LuBackSubstituteReal(TiltFacts4bTopVect, IndxTopVect4b, ymatrix4bTopVect)


            If GeneratePlots = True Then
                Dim FTestPlot As New Plot("Time (ns)", "Calibration voltage factor (V/V)", "New 1 kHz cal scan voltages")
                Dim STestPlot As New Plot("Time (ns)", "Calibration voltage factor (V/V)", "Old 1 kHz cal scan voltages")
                FTestPlot.AddCurve(EOSCalTop.Vector(1), TopCalRefVect, "Top")
                FTestPlot.AddCurve(EOSCalBot.Vector(1), -BotCalRefVect, "Bottom")
                STestPlot.AddCurve(EOSCalTop.Vector(1), TopCalRefVect, "Top")
                STestPlot.AddCurve(EOSCalBot.Vector(1), -BotCalRefVect, "Bottom")

                FTestPlot.AddCurve(EOSCalTop.Vector(1), TopCalRefVectReduced, "Top reduced")
                FTestPlot.AddCurve(EOSCalBot.Vector(1), -BotCalRefVectReduced, "Bottom reduced")

                '===========TOP CASE 1
                Dim TopFittedImpulseResponseVectB As New RealMatrix(EOSScanTop.NRows, 1)
                Dim BotFittedImpulseResponseVectB As New RealMatrix(EOSScanTop.NRows, 1)
                ' Load Top and bottom inputs with calibration  data
                For J = 1 To EOSScanTop.NRows
                    ' Evaluates the three-term model on the scan rows, using the scan's own column
                    ' 11, so the fit can be compared with the calibration points.
                    TopFittedImpulseResponseVectB(J, 1) = ymatrix(1, 1)
                    TopFittedImpulseResponseVectB(J, 1) = TopFittedImpulseResponseVectB(J, 1) + ymatrix(2, 1) * EOSScanTop(J, 11)
                    TopFittedImpulseResponseVectB(J, 1) = TopFittedImpulseResponseVectB(J, 1) + ymatrix(3, 1) * EOSScanTop(J, 11) * EOSScanTop(J, 1)
                    BotFittedImpulseResponseVectB(J, 1) = zmatrix(1, 1)
                    BotFittedImpulseResponseVectB(J, 1) = BotFittedImpulseResponseVectB(J, 1) + zmatrix(2, 1) * EOSScanBot(J, 11)
                    BotFittedImpulseResponseVectB(J, 1) = BotFittedImpulseResponseVectB(J, 1) + zmatrix(3, 1) * EOSScanBot(J, 11) * EOSScanTop(J, 1)
                Next

                FTestPlot.AddCurve(EOSScanTop.Vector(1), TopFittedImpulseResponseVectB, "Top fit")
                FTestPlot.AddCurve(EOSScanTop.Vector(1), -BotFittedImpulseResponseVectB, "Bottom fit")

                '======Fit case 4b tilt factors
                For J = 1 To EOSScanTop.NRows
                    ' Evaluates the cubic-in-time coefficients on the scan time axis for the
                    ' second plot.
                    TopFittedImpulseResponseVectB(J, 1) = xmatrix4bTopVect(1, 1) + xmatrix4bTopVect(2, 1) * EOSScanTop(J, 1)
                    TopFittedImpulseResponseVectB(J, 1) = TopFittedImpulseResponseVectB(J, 1) + xmatrix4bTopVect(3, 1) * (EOSScanTop(J, 1)) ^ 2
                    TopFittedImpulseResponseVectB(J, 1) = TopFittedImpulseResponseVectB(J, 1) + xmatrix4bTopVect(4, 1) * (EOSScanTop(J, 1)) ^ 3


                    BotFittedImpulseResponseVectB(J, 1) = ymatrix4bTopVect(1, 1) + ymatrix4bTopVect(2, 1) * EOSScanTop(J, 1)
                    BotFittedImpulseResponseVectB(J, 1) = BotFittedImpulseResponseVectB(J, 1) + ymatrix4bTopVect(3, 1) * (EOSScanTop(J, 1)) ^ 2
                    BotFittedImpulseResponseVectB(J, 1) = BotFittedImpulseResponseVectB(J, 1) + ymatrix4bTopVect(4, 1) * (EOSScanTop(J, 1)) ^ 3
                Next

                STestPlot.AddCurve(EOSScanTop.Vector(1), TopFittedImpulseResponseVectB, "Old top fit")
                STestPlot.AddCurve(EOSScanTop.Vector(1), -BotFittedImpulseResponseVectB, "Old bottom fit")
                FTestPlot.Show()
                STestPlot.Show()
            End If


            ' Each scan sample is divided by its branch's fitted calibration value. For example,
            ' cubic coefficients (1.2, 0.01, 0, 0) at t = 5 give 1.25, turning a sample of 0.5
            ' into 0.4.
            For I = 1 To EOSScanTop.NRows

                Dim TopNormDenomVect As Double
                Dim BotNormDenomVect As Double


                ' Selection 0 or below uses the cubic-in-time model, matching the zeroed reduced
                ' data set up at the start. Any positive selection uses the three-term model
                ' driven by the scan's column 11.
                If myPullDownSelection1 <= 0 Then

                    TopNormDenomVect = xmatrix4bTopVect(1, 1) + xmatrix4bTopVect(2, 1) * EOSScanTop(I, 1)
                    TopNormDenomVect = TopNormDenomVect + xmatrix4bTopVect(3, 1) * (EOSScanTop(I, 1)) ^ 2
                    TopNormDenomVect = TopNormDenomVect + xmatrix4bTopVect(4, 1) * (EOSScanTop(I, 1)) ^ 3

                    BotNormDenomVect = ymatrix4bTopVect(1, 1) + ymatrix4bTopVect(2, 1) * EOSScanTop(I, 1)
                    BotNormDenomVect = BotNormDenomVect + ymatrix4bTopVect(3, 1) * (EOSScanTop(I, 1)) ^ 2
                    BotNormDenomVect = BotNormDenomVect + ymatrix4bTopVect(4, 1) * (EOSScanTop(I, 1)) ^ 3
                Else
                    '------  Load Top and bottom inputs with calibration  data
                    TopNormDenomVect = ymatrix(1, 1)
                    TopNormDenomVect = TopNormDenomVect + ymatrix(2, 1) * EOSScanTop(I, 11)
                    TopNormDenomVect = TopNormDenomVect + ymatrix(3, 1) * EOSScanTop(I, 11) * EOSScanTop(I, 1)

                    BotNormDenomVect = zmatrix(1, 1)
                    BotNormDenomVect = BotNormDenomVect + zmatrix(2, 1) * EOSScanBot(I, 11)
                    BotNormDenomVect = BotNormDenomVect + zmatrix(3, 1) * EOSScanBot(I, 11) * EOSScanTop.Element(I, 1)

                End If

                '=======Apply normalization factor
                TopRawVect(I, 1) = TopRawVect(I, 1) / TopNormDenomVect
                BotRawVect(I, 1) = BotRawVect(I, 1) / BotNormDenomVect

            Next



            If GeneratePlots = True Then
                Dim TestPlot As New Plot("Time (ns)", "Normalized voltage (V/C)", "Normalized lockin voltages")
                TestPlot.AddCurve(EOSScanTopCorr, TopRawVect, "Top")
                TestPlot.AddCurve(EOSScanBotCorr, BotRawVect, "Bot")
                TestPlot.Show()
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '========Transformation to the frequency domain

            Dim NFreq As Integer = Frequencies.NRows

            Dim TotalVoltageMatrixTF As New ComplexMatrix(NFreq, 1)
            Dim TopNumerMatrixTF As New ComplexMatrix(NFreq, 1)
            Dim BotNumerMatrixTF As New ComplexMatrix(NFreq, 1)

            ' The normalized branches are transformed on their corrected time axes directly onto
            ' the given frequencies; the results land in the preallocated complex vectors.
            TimeToFixedFrequency(EOSScanTopCorr, TopRawVect, Frequencies, TopNumerMatrixTF, Nothing)
            TimeToFixedFrequency(EOSScanBotCorr, BotRawVect, Frequencies, BotNumerMatrixTF, Nothing)

            Dim TopTheta As New RealMatrix(TotalVoltageMatrixTF.NRows, 1)

            ' The unwrapped phase is passed through PhaseLinearize with the MaxPhaseLin setting.
            ' The spectrum is then rebuilt as its original magnitude times e^(iθ) with the new
            ' phase. TopTheta is reused as scratch space for the bottom branch.
            TopTheta = PhaseLinearize(UnWrap(TopNumerMatrixTF), Frequencies, MaxPhaseLin)

            For I = 1 To TotalVoltageMatrixTF.NRows
                TopNumerMatrixTF(I, 1) = modComplexFunctions.Abs(TopNumerMatrixTF(I, 1)) * modComplexFunctions.Exp(toComplex(0, 1) * TopTheta(I, 1))
            Next
            TopTheta = PhaseLinearize(UnWrap(BotNumerMatrixTF), Frequencies, MaxPhaseLin)
            For I = 1 To TotalVoltageMatrixTF.NRows
                BotNumerMatrixTF(I, 1) = modComplexFunctions.Abs(BotNumerMatrixTF(I, 1)) * modComplexFunctions.Exp(toComplex(0, 1) * TopTheta(I, 1))
            Next
            ' The two branches are summed only after each has had its phase replaced, and the sum
            ' is scaled by the fixed factor 5e-10.
            TotalVoltageMatrixTF = 5 * 10 ^ -10 * (TopNumerMatrixTF + BotNumerMatrixTF)

            Dim TotalVoltageTheta As New RealMatrix(TotalVoltageMatrixTF.NRows, 1)
            ' The summed response goes through the same unwrap and linearize step, keeping its
            ' magnitude.
            TotalVoltageTheta = PhaseLinearize(UnWrap(TotalVoltageMatrixTF), Frequencies, MaxPhaseLin)

            For I = 1 To TotalVoltageMatrixTF.NRows
                TotalVoltageMatrixTF(I, 1) = modComplexFunctions.Abs(TotalVoltageMatrixTF(I, 1)) * modComplexFunctions.Exp(toComplex(0, 1) * TotalVoltageTheta(I, 1))
            Next

            If GeneratePlots = True Then

                Dim PlotMatrixTF1 As New ComplexMatrix(Frequencies.NRows, 1)
                ' Compares the branch difference, scaled by the same factor, with the sum and
                ' plots the ratio in dB.
                PlotMatrixTF1 = DivideElementByElement(5 * 10 ^ -10 * (TopNumerMatrixTF - BotNumerMatrixTF), TotalVoltageMatrixTF)

                Dim TestPlot As New Plot("Frequency (GHz)", "Ratio (dB)", "Ratio of slot response to sum")
                TestPlot.AddCurve(Frequencies, dB(PlotMatrixTF1), "")

                TestPlot.Show()
            End If

            ' The 9-column layout follows the real/imaginary two-port convention: frequency, then
            ' S11, S21, S12 and S22 as real/imaginary pairs. The plot labels below read S11 from
            ' columns 2–3, S21 from 4–5 and S22 from 8–9.
            Dim s2pData As New RealMatrix(Frequencies.NRows, 9, ".s2p")
            Dim GammaCPWPDInLineVect = New ComplexMatrix(Frequencies.NRows, 1)
            Dim TotalGammaVect As New ComplexMatrix(Frequencies.NRows, 1)
            Dim CPWGammaPDLoadVect As New RealMatrix(1, 9)
            Dim CombinedProbeHeadS As New RealMatrix(Frequencies.NRows - 1, 9, ".s2p")
            Dim CombinedStotalVect As New RealMatrix(Frequencies.NRows, 9, ".s2p")

            'We're assuming the tip will always be terminated by the DC resistance of the probe, whatever it may be. RDC is one-sided.
            CPWGammaPDLoadVect(1, 2) = RProbeDC / (RProbeDC + 100)
            CPWGammaPDLoadVect(1, 8) = CPWGammaPDLoadVect(1, 2)
            CPWGammaPDLoadVect(1, 4) = 100 / (RProbeDC + 100)
            CPWGammaPDLoadVect(1, 6) = CPWGammaPDLoadVect(1, 4)

            ' The built row goes above ProbeHeadS. ProbeHeadS must therefore hold one fewer row
            ' than Frequencies for the later per-frequency SMatrix lookup to stay in range.
            s2pData = Stack(CPWGammaPDLoadVect, ProbeHeadS)
            s2pData.DataType = ".s2p"

            ' '' 3/2010 change to include the dark resistance of the photodiode S2P
            CPWGammaPDLoadVect(1, 2) = (CPWResDCRes - 50) / (CPWResDCRes + 50)

            CPWGammaPDLoadVect(1, 8) = CPWGammaPDLoadVect(1, 2)


            '===Get the total S21 vector, used to measure the voltage induced by the probe
            CombinedStotalVect = Stack(CPWGammaPDLoadVect, CPWResSPar)
            TotalGammaVect.VectorRealPart(1) = CombinedStotalVect.Vector(2)
            TotalGammaVect.VectorImagPart(1) = CombinedStotalVect.Vector(3)

            ' The first-row reflections become the signed magnitudes of PDSparams' own first row,
            ' so the prepended point is real-valued. The sign of S11 follows the real part of S11.
            CPWGammaPDLoadVect(1, 2) = Math.Sqrt(PDSparams(1, 2) ^ 2 + PDSparams(1, 3) ^ 2)
            CPWGammaPDLoadVect(1, 8) = Math.Sqrt(PDSparams(1, 8) ^ 2 + PDSparams(1, 9) ^ 2)

            If PDSparams(1, 2) < 0 Then
                CPWGammaPDLoadVect(1, 2) = -CPWGammaPDLoadVect(1, 2)
                If CombinedProbeHeadS(1, 8) < 0 Then CPWGammaPDLoadVect(1, 8) = -CPWGammaPDLoadVect(1, 8)
            End If

            CombinedStotalVect = Stack(CPWGammaPDLoadVect, PDSparams)

            '===Get the total gamma vector, used to de-embed the total voltage
            If myPullDownSelection2 <= 0 Then
                GammaCPWPDInLineVect.VectorRealPart(1) = CombinedStotalVect.Vector(2)
                GammaCPWPDInLineVect.VectorImagPart(1) = CombinedStotalVect.Vector(3)
            Else
                GammaCPWPDInLineVect.VectorRealPart(1) = CombinedStotalVect.Vector(8)
                GammaCPWPDInLineVect.VectorImagPart(1) = CombinedStotalVect.Vector(9)
            End If

            If GeneratePlots = True Then
                Dim DisplayTotalGammaMatrix As New ComplexMatrix(Frequencies.NRows, 1)
                Dim FTestPlot As New Plot("Frequency (GHz)", "Magnitude (dB)", "Scattering parameters")
                Dim STestPlot As New Plot("Frequency (GHz)", "Phase (degrees)", "Scattering parameters")
                FTestPlot.AddCurve(Frequencies, dB(TotalGammaVect), "Gamma CPW load")
                FTestPlot.AddCurve(Frequencies, dB(GammaCPWPDInLineVect), "Gamma PD")
                DisplayTotalGammaMatrix.VectorRealPart(1) = s2pData.Vector(2)
                DisplayTotalGammaMatrix.VectorImagPart(1) = s2pData.Vector(3)
                FTestPlot.AddCurve(Frequencies, dB(DisplayTotalGammaMatrix), "S11 probe head")
                DisplayTotalGammaMatrix.VectorRealPart(1) = s2pData.Vector(4)
                DisplayTotalGammaMatrix.VectorImagPart(1) = s2pData.Vector(5)
                FTestPlot.AddCurve(Frequencies, dB(DisplayTotalGammaMatrix), "S21 probe head")
                STestPlot.AddCurve(Frequencies, 180 / Math.PI * PhaseLinearize(UnWrap(DisplayTotalGammaMatrix), Frequencies, 40), "S21 probe head")
                DisplayTotalGammaMatrix.VectorRealPart(1) = s2pData.Vector(8)
                DisplayTotalGammaMatrix.VectorImagPart(1) = s2pData.Vector(9)
                FTestPlot.AddCurve(Frequencies, dB(DisplayTotalGammaMatrix), "S22 probe head")
                FTestPlot.Show()
                STestPlot.Show()
            End If

            ' The first reflection point is replaced by the signed magnitude of the second. A
            ' second point of −0.3 + 0.4i gives −0.5.
            GammaCPWPDInLineVect(1, 1) = modComplexFunctions.Abs(GammaCPWPDInLineVect(2, 1))
            If GammaCPWPDInLineVect.Re(2, 1) < 0 Then GammaCPWPDInLineVect(1, 1) = -GammaCPWPDInLineVect(1, 1)


            Dim TimeDomainFilterCosTaper As New ComplexMatrix(Frequencies.NRows, 1)
            Dim Tmatrix As New ComplexMatrix(2, 2)

            ' At each frequency, the summed voltage V is multiplied by (1 − ΓP·S11 − ΓT·S22 −
            ' ΓP·ΓT·(S21·S12 − S11·S22)) / ((1 + ΓT)·S21). Here ΓP is the photodiode reflection,
            ' ΓT the CPW load reflection, and the S-parameters are the probe-head values for that
            ' frequency. Despite its name, TimeDomainFilterCosTaper holds this corrected voltage
            ' from here on.
            For I = 1 To Frequencies.NRows
                Tmatrix = s2pData.SMatrix(I)
                TimeDomainFilterCosTaper(I, 1) = 1 - GammaCPWPDInLineVect(I, 1) * Tmatrix(1, 1) - TotalGammaVect(I, 1) * Tmatrix(2, 2) - GammaCPWPDInLineVect(I, 1) * TotalGammaVect(I, 1) * (Tmatrix(2, 1) * Tmatrix(1, 2) - Tmatrix(1, 1) * Tmatrix(2, 2))
                TimeDomainFilterCosTaper(I, 1) = TimeDomainFilterCosTaper(I, 1) / (toComplex(1, 0) + TotalGammaVect(I, 1))
                TimeDomainFilterCosTaper(I, 1) = TimeDomainFilterCosTaper(I, 1) / Tmatrix(2, 1)
                TimeDomainFilterCosTaper(I, 1) = TotalVoltageMatrixTF(I, 1) * TimeDomainFilterCosTaper(I, 1)
            Next


            Dim AutocorTimeBeforeVect As New RealMatrix(AutoCorBeforeTimeData.NRows, 1)
            ' The autocorrelation time step is AutocorScale × DivAutocor × 0.01 / (1000 × (N +
            ' 1)). For example, scale 2, division 5 and N = 999 give 1e-7 per sample.
            Dim DelScan As Double = AutocorScale * DivAutocor * 0.001 * 10 / (1000.0 * (AutoCorBeforeTimeData.NRows + 1))
            Dim AutocorBeforeBaseline As Double = 0
            Dim AutocorAfterBaseline As Double = 0
            ' Each baseline is the mean of the first 100 and last 100 samples, so every record
            ' needs at least 100 rows. With fewer than 200 rows, some samples are counted twice.
            For I = 1 To 100
                AutocorBeforeBaseline = AutocorBeforeBaseline + AutoCorBeforeTimeData(I, 1)
                AutocorBeforeBaseline = AutocorBeforeBaseline + AutoCorBeforeTimeData(AutoCorBeforeTimeData.NRows + 1 - I, 1)
                AutocorAfterBaseline = AutocorAfterBaseline + AutoCorAfterTimeData(I, 1)
                AutocorAfterBaseline = AutocorAfterBaseline + AutoCorAfterTimeData(AutoCorAfterTimeData.NRows + 1 - I, 1)
            Next
            AutocorBeforeBaseline = AutocorBeforeBaseline / 200
            AutocorAfterBaseline = AutocorAfterBaseline / 200

            ' Both records are indexed by the before record's length and share its time axis, so
            ' the after record must have at least as many rows.
            For I = 1 To AutoCorBeforeTimeData.NRows
                AutocorTimeBeforeVect(I, 1) = I * DelScan
                AutoCorBeforeTimeData(I, 1) = AutoCorBeforeTimeData(I, 1) - AutocorBeforeBaseline
                AutoCorAfterTimeData(I, 1) = AutoCorAfterTimeData(I, 1) - AutocorAfterBaseline
            Next

            Dim AutocorNumer As New ComplexMatrix(NFreq, 1)
            Dim AutocorDenom As New ComplexMatrix(NFreq, 1)
            Dim PhaseValueVect As New RealMatrix(1, 1)
            Dim BeforeMagAutocorrelation As New ComplexMatrix(NFreq, 1)
            Dim AfterMagAutocorrelation As New ComplexMatrix(NFreq, 1)

            TimeToFixedFrequency(AutocorTimeBeforeVect, AutoCorBeforeTimeData, Frequencies, AutocorDenom, Nothing)
            TimeToFixedFrequency(AutocorTimeBeforeVect, AutoCorAfterTimeData, Frequencies, AutocorNumer, Nothing)

            For I = 1 To NFreq
                ' Each magnitude spectrum is divided by its own first-frequency value, so its
                ' first entry is 1 and later entries are relative to it.
                BeforeMagAutocorrelation(I, 1) = modComplexFunctions.Abs(AutocorDenom(I, 1) / AutocorDenom(1, 1))
                AfterMagAutocorrelation(I, 1) = modComplexFunctions.Abs(AutocorNumer(I, 1) / AutocorNumer(1, 1)) 'Magnitude of autocorrelation experiment for both positive and negative branches of the autocorrelation
            Next

            If GeneratePlots = True Then
                Dim TestPlot2 As New Plot("Time", "Autocorrelation measurement", "Before and after autocorrelations")
                TestPlot2.AddCurve(AutocorTimeBeforeVect, AutoCorBeforeTimeData, "Autocorrelation before")
                TestPlot2.AddCurve(AutocorTimeBeforeVect, AutoCorAfterTimeData, "Autocorrelation after")
                TestPlot2.Show()
            End If


            Dim ProbeTipInputVect As New RealMatrix(1, 1)
            Dim TopProbeMagVect As New ComplexMatrix(NFreq, 1)
            Dim BotProbeMagVect As New ComplexMatrix(NFreq, 1)
            Dim ProbeAngleInputVect As New RealMatrix(NFreq, 1)
            Dim TopProbeAngle As New ComplexMatrix(NFreq, 1)
            ProbeTipInputVect.Fill(ImpulseResponseMag)

            ' Impulse function change from 30 micron probe tip data to CPWCenterWidth
            For I = 1 To ProbeTipInputVect.NRows
                ' Column 3 is scaled by the ratio CPWCenterWidth / 0.00003 while still in dB.
                ' Columns 3 to 6 are then converted to linear amplitude with 10^(x/20). −6 dB
                ' becomes about 0.501, but at half the width it first becomes −3 dB and then about
                ' 0.708.
                ProbeTipInputVect(I, 3) = ProbeTipInputVect(I, 3) * CPWCenterWidth / 0.00003
                For J = 3 To 6
                    ProbeTipInputVect(I, J) = 10 ^ (ProbeTipInputVect(I, J) / 20)
                Next
            Next

            ' Linterp resamples each column onto the requested frequencies, using column 1 of the
            ' table as the x axis.
            TopProbeMagVect = Linterp(Frequencies, ProbeTipInputVect.Vector(3), ProbeTipInputVect.Vector(1))
            BotProbeMagVect = Linterp(Frequencies, ProbeTipInputVect.Vector(4), ProbeTipInputVect.Vector(1))
            ' TopProbeAngle is built from the linear magnitude in column 6, and it is later used
            ' as one more divisor.
            TopProbeAngle = Linterp(Frequencies, ProbeTipInputVect.Vector(6), ProbeTipInputVect.Vector(1))
            '===== Gets probe magnitude parametrized to new badwidth
            ProbeTipInputVect.Fill(ImpulseResponsePhase)
            For I = 1 To ProbeTipInputVect.NRows
                ' The phase table's column 3 is converted from degrees to radians and scaled by
                ' the same width ratio; column 4 is only converted to radians.
                ProbeTipInputVect(I, 3) = ProbeTipInputVect(I, 3) * Math.PI / 180 * CPWCenterWidth / 0.00003
                ProbeTipInputVect(I, 4) = ProbeTipInputVect(I, 4) * Math.PI / 180
            Next
            ProbeAngleInputVect = Linterp(Frequencies, ProbeTipInputVect.Vector(3), ProbeTipInputVect.Vector(1))
            For I = 1 To NFreq
                ' The interpolated phases are attached to the top and bottom magnitudes, making
                ' both probe responses complex.
                TopProbeMagVect(I, 1) = TopProbeMagVect(I, 1) * modComplexFunctions.Exp(toComplex(0, 1) * ProbeAngleInputVect(I, 1))
            Next
            ProbeAngleInputVect = Linterp(Frequencies, ProbeTipInputVect.Vector(4), ProbeTipInputVect.Vector(1))
            For I = 1 To NFreq
                BotProbeMagVect(I, 1) = BotProbeMagVect(I, 1) * modComplexFunctions.Exp(toComplex(0, 1) * ProbeAngleInputVect(I, 1))
            Next
            For I = 1 To NFreq
                ' The corrected voltage is divided by the mean of the before and after
                ' autocorrelation magnitudes, then by the top probe response, the column-6 factor
                ' and the bottom probe response, in that order.
                TimeDomainFilterCosTaper(I, 1) = TimeDomainFilterCosTaper(I, 1) / (0.5 * (AfterMagAutocorrelation(I, 1) + BeforeMagAutocorrelation(I, 1)))
                TimeDomainFilterCosTaper(I, 1) = TimeDomainFilterCosTaper(I, 1) / TopProbeMagVect(I, 1)
                TimeDomainFilterCosTaper(I, 1) = TimeDomainFilterCosTaper(I, 1) / TopProbeAngle(I, 1)
                TimeDomainFilterCosTaper(I, 1) = TimeDomainFilterCosTaper(I, 1) / BotProbeMagVect(I, 1)
            Next

            ' After all divisions, the phase is unwrapped and linearized once more, and the
            ' magnitude is kept as is.
            TotalVoltageTheta = PhaseLinearize(UnWrap(TimeDomainFilterCosTaper), Frequencies, MaxPhaseLin)

            For I = 1 To TotalVoltageMatrixTF.NRows
                TimeDomainFilterCosTaper(I, 1) = modComplexFunctions.Abs(TimeDomainFilterCosTaper(I, 1)) * modComplexFunctions.Exp(toComplex(0, 1) * TotalVoltageTheta(I, 1))
            Next

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If GeneratePlots = True Then
                Dim TestPlot As New Plot("Frequency (GHz)", "Magnitude of voltage response (V/C)", "Mismatch correction comparison")
                TestPlot.AddCurve(Frequencies, modComplexFunctions.Abs(TotalVoltageMatrixTF), "No mismatch correction")
                TestPlot.AddCurve(Frequencies, modComplexFunctions.Abs(TimeDomainFilterCosTaper), "Mismatch corrected")
                TestPlot.Show()
            End If

            Dim dBAdjustOffsetMatrix As New RealMatrix(Frequencies.NRows, 1)
            If GeneratePlots = True Then
                Dim TestPlot As New Plot("Frequency (GHz)", "Magnitude of voltage response (dB)", "Mismatch correction comparison")
                ' Each curve is shifted by its own first-point level, 10·log10(|V₁|²), so both
                ' curves start at 0 dB and only their shapes are compared.
                dBAdjustOffsetMatrix.Fill(10 * Log10(TotalVoltageMatrixTF.Re(1, 1) * TotalVoltageMatrixTF.Re(1, 1) + TotalVoltageMatrixTF.Im(1, 1) * TotalVoltageMatrixTF.Im(1, 1)), 1, -1, 1, -1)
                dBAdjustOffsetMatrix = dB(TotalVoltageMatrixTF) - dBAdjustOffsetMatrix

                TestPlot.AddCurve(Frequencies, dBAdjustOffsetMatrix, "No mismatch correction")
                dBAdjustOffsetMatrix.Fill(10 * Log10(TimeDomainFilterCosTaper.Re(1, 1) * TimeDomainFilterCosTaper.Re(1, 1) + TimeDomainFilterCosTaper.Im(1, 1) * TimeDomainFilterCosTaper.Im(1, 1)), 1, -1, 1, -1)
                dBAdjustOffsetMatrix = dB(TimeDomainFilterCosTaper) - dBAdjustOffsetMatrix
                TestPlot.AddCurve(Frequencies, dBAdjustOffsetMatrix, "Mismatch corrected")
                TestPlot.Show()

                Dim TestPlot2 As New Plot("Frequency (GHz)", "Phase of voltage response (degrees)", "Mismatch correction comparison")
                TestPlot2.AddCurve(Frequencies, Phase(TotalVoltageMatrixTF), "No mismatch correction")
                TestPlot2.AddCurve(Frequencies, Phase(TimeDomainFilterCosTaper), "Mismatch corrected")
                TestPlot2.Show()
            End If


            '================================================================
            Dim FreqCompsFinVect As New RealMatrix(NFreq, 3, ".complex")

            ' Output rows hold frequency, real part and imaginary part of the fully corrected
            ' response, one row per requested frequency.
            For J = 1 To NFreq
                FreqCompsFinVect(J, 1) = Frequencies(J, 1)
                FreqCompsFinVect(J, 2) = TimeDomainFilterCosTaper(J, 1).Re
                FreqCompsFinVect(J, 3) = TimeDomainFilterCosTaper(J, 1).Im
            Next

            ' Assigning to the function name sets the return value; any ByRef arguments changed
            ' above stay changed for the caller.
            SolveEOS = FreqCompsFinVect
        End Function

    End Class

End Module
