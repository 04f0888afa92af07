Imports ZedGraph
Imports System
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports CustomFormControls
Partial Public Class Measurement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Besides the columns listed below, this writes 11 sigma, 12 and 13 percentile bounds minus
    ''' the mean, 14 the root-sum-square deviation, 15 and 16 plus and minus the expanded value, 17
    ''' to 24 bootstrap limits and 25 the mean minus the unperturbed result, so myResult needs at
    ''' least 25 columns. ResamplePlease False skips the bootstrap.
    ''' </summary>
    Private Sub GetMeanStdUnc95Percent(ByRef myResult As RealMatrix, ByRef myDeviations As RealMatrix, ByVal ResamplePlease As Boolean)

        'This sub takes myresult, a realmatrix that has been initialised to the unperturbed result, 
        'and adds the following columns filled with results
        '1 Unperturbed result (to add comlexly to the monte carlo results before transformation)
        '2 Mean transformed result
        '3 Top of bar with symmetric errors Line + sigma
        '4 Bottom of bar with symmetric errors Line - sigma
        '5 Top of bar with asymmetrix errors Line + 95% top error
        '6 Bottom of bar with asymmetric errors Line - 95% bottom error
        '7 Transformed unperturbed  + symmetric error
        '8 Transformed unperturbed  - symmetric error
        '9 Transformed unperturbed  + 95% error
        '10 Transformed unerturbed - 95% error 


        Dim SFileType As String = (Path.GetExtension(flvMeasSParams.Items(0).SubItems(1).Text)).ToLower
        ' "_binary" is stripped so binary files are treated as their base type.
        SFileType = SFileType.Replace("_binary", "")

        ToolStripProgressBar1.Value = 0
        ToolStripStatusLabel1.Text = "Finding uncertainties."
        ' DoEvents lets the label and progress bar repaint before the long work.
        Application.DoEvents()

        Dim ComplexUnperturbedResult As New ComplexMatrix(myResult.NRows, 1) 'returns the unmodified result

        ComplexUnperturbedResult = GetComplexVector(0, True, SFileType) 'this used for zero iteration and whenever monte carlo is true
        'ignore the monte carlo parameters which are used by the function GetComplexVector

        Dim TransformedUnperturbedResult As New RealMatrix(ComplexUnperturbedResult.NRows, 1, "")
        ' Transformed against itself, the in-phase value equals the modulus and the quadrature
        ' value is zero.
        TransformedUnperturbedResult = TransformedVector(ComplexUnperturbedResult, ComplexUnperturbedResult)

        myResult.Vector(1) = TransformedUnperturbedResult

        'add these unperturbed results to perturbed files for zeroing
        Dim MonteCarloSize As Integer = flvMonteCarloPerturbedSParams.Items.Count
        Dim PerturbationSize As Integer = flvPerturbedSParams.Items.Count

        Dim TransformedPerturbedResults As New RealMatrix(TransformedUnperturbedResult.NRows, 1, "")
        Dim Variance As New RealMatrix(TransformedUnperturbedResult.NRows, 1, "")
        Dim SensitivityTopBudget As New RealMatrix(TransformedUnperturbedResult.NRows, 1, "")
        Dim degreesoffreedom As New RealMatrix(TransformedUnperturbedResult.NRows, 1, "")



        'prepare for standard deviation and Ninetyfive percentile confidence interval
        myDeviations.ReDimension(myResult.NRows, PerturbationSize + 1)

        ' With three or fewer Monte Carlo files, columns 2 to 6, 11 to 13 and 17 to 25 are not
        ' written here.
        If MonteCarloSize > 3 Then
            'means are zeroed to unperturbed results and monte carlo transformed to S21 values
            Dim MonteCarloPerturbedMeanZeroed As New RealMatrix(myResult.NRows, MonteCarloSize, "")

            For CurrentIteration As Integer = 1 To MonteCarloSize
                ' Each Monte Carlo file is transformed relative to the unperturbed vector, so
                ' phase and in-phase/quadrature are measured around it.
                MonteCarloPerturbedMeanZeroed.Vector(CurrentIteration) = TransformedVector(GetComplexVector(CurrentIteration, True, SFileType), ComplexUnperturbedResult)
            Next CurrentIteration

            'find mean and ninetyfive percent bounds
            Dim MeanSigmaUp95Low95Results As New RealMatrix(myResult.NRows, 4, "")
            MeanSigmaUp95Low95Results = MeanSigmaUp95Low95(MonteCarloPerturbedMeanZeroed, 0, ConfidenceLimit.Text)
            myResult.Vector(2) = MeanSigmaUp95Low95Results.Vector(1)
            ' Column 25 depends on columns 1 and 2, so it must follow both assignments.
            myResult.Vector(25) = myResult.Vector(2) - myResult.Vector(1)
            myResult.Vector(3) = MeanSigmaUp95Low95Results.Vector(1) + MeanSigmaUp95Low95Results.Vector(2)

            myResult.Vector(4) = MeanSigmaUp95Low95Results.Vector(1) - MeanSigmaUp95Low95Results.Vector(2)
            myResult.Vector(5) = MeanSigmaUp95Low95Results.Vector(3)
            myResult.Vector(6) = MeanSigmaUp95Low95Results.Vector(4)
            myResult.Vector(11) = MeanSigmaUp95Low95Results.Vector(2)

            myResult.Vector(12) = MeanSigmaUp95Low95Results.Vector(3) - MeanSigmaUp95Low95Results.Vector(1)
            myResult.Vector(13) = MeanSigmaUp95Low95Results.Vector(4) - MeanSigmaUp95Low95Results.Vector(1)
            Dim ResampleCount As Integer = 0
            If IsNumeric(NResample.Text) Then
                If CInt(ValInternational(NResample.Text)) > 0 Then
                    ResampleCount = CInt(ValInternational(NResample.Text))
                End If
            End If
            If ResampleCount > 1 And ResamplePlease Then
                Dim ResampledResult As RealMatrix
                ToolStripProgressBar1.Maximum = ResampleCount
                ResampledResult = New RealMatrix(myResult.NRows, 4, "")
                Dim ResampledMeans As New RealMatrix(myResult.NRows, ResampleCount, "")
                Dim ResampledSigmaTop As New RealMatrix(myResult.NRows, ResampleCount, "")
                Dim ResampledUp95 As New RealMatrix(myResult.NRows, ResampleCount, "")
                Dim ResampledLow95 As New RealMatrix(myResult.NRows, ResampleCount, "")

                For CurrentResample As Integer = 1 To ResampleCount
                    ToolStripProgressBar1.Value = CurrentResample
                    ToolStripStatusLabel1.Text = "Resampling " & CurrentResample.ToString & " of " & ResampleCount.ToString & "."
                    Application.DoEvents()
                    ResampledResult = MeanSigmaUp95Low95(MonteCarloPerturbedMeanZeroed, CurrentResample, ConfidenceLimit.Text)
                    ResampledMeans.Vector(CurrentResample) = ResampledResult.Vector(1)
                    ResampledSigmaTop.Vector(CurrentResample) = ResampledResult.Vector(2)
                    ResampledUp95.Vector(CurrentResample) = ResampledResult.Vector(3)
                    ResampledLow95.Vector(CurrentResample) = ResampledResult.Vector(4)
                Next CurrentResample

                'find 2.5 and 97.5% ile confidence limits for the monte carlo means
                ResampledResult = MeanSigmaUp95Low95(ResampledMeans, 0, ResampleConfInterval.Text)
                ' Bounds on the mean and on the up/low limits are stored as offsets from the
                ' unperturbed result; the sigma bounds in columns 19 and 20 are stored as they
                ' are.
                myResult.Vector(17) = ResampledResult.Vector(3) - myResult.Vector(1)
                myResult.Vector(18) = ResampledResult.Vector(4) - myResult.Vector(1)

                'find 2.5 and 97.5% ile confidence limits for sigma
                ResampledResult = MeanSigmaUp95Low95(ResampledSigmaTop, 0, ResampleConfInterval.Text)
                myResult.Vector(19) = ResampledResult.Vector(3)
                myResult.Vector(20) = ResampledResult.Vector(4)

                'find 2.5 and 97.5% ile confidence limits for the monte carlo modified up95 limit
                ResampledResult = MeanSigmaUp95Low95(ResampledUp95, 0, ResampleConfInterval.Text)
                myResult.Vector(21) = ResampledResult.Vector(3) - myResult.Vector(1)
                myResult.Vector(22) = ResampledResult.Vector(4) - myResult.Vector(1)

                'find 2.5 and 97.5% ile confidence limits for the monte carlo modified low95 limit
                ResampledResult = MeanSigmaUp95Low95(ResampledLow95, 0, ResampleConfInterval.Text)
                myResult.Vector(23) = ResampledResult.Vector(3) - myResult.Vector(1)
                myResult.Vector(24) = ResampledResult.Vector(4) - myResult.Vector(1)


            End If
        End If

        ToolStripProgressBar1.Value = 0
        ToolStripStatusLabel1.Text = "Performing sensitivity analysis."
        Application.DoEvents()

        If PerturbationSize > 0 Then
            Dim ConfidenceProb As Double = 0.025
            If Complex_Number_Class.modComplexFunctions.IsNumericInternational(ConfidenceLimit.Text) Then
                If Complex_Number_Class.modComplexFunctions.ValInternational(ConfidenceLimit.Text) > 0 And Complex_Number_Class.modComplexFunctions.ValInternational(ConfidenceLimit.Text) <= 100 Then
                    ' ConfidenceLimit is a two-sided percentage; 95 gives one tail of 0.025.
                    ' Non-numeric values or values outside 0 to 100 keep 0.025.
                    ConfidenceProb = 0.5 * (1 - (Complex_Number_Class.modComplexFunctions.ValInternational(ConfidenceLimit.Text) / 100.0))
                End If

            End If
            For CurrentIteration As Integer = 1 To PerturbationSize

                TransformedPerturbedResults = TransformedVector(GetComplexVector(CurrentIteration, False, SFileType), ComplexUnperturbedResult)

                Dim dof As Double = Getdof(CurrentIteration)

                For I As Integer = 1 To TransformedUnperturbedResult.NRows

                    Dim tmp As Double = Complex_Number_Class.modComplexFunctions.Abs((TransformedPerturbedResults.Element(I, 1) - TransformedUnperturbedResult.Element(I, 1)))
                    ' Column 1 of myDeviations is reserved for the root-sum-square total written
                    ' below; file k goes in column k + 1.
                    myDeviations.Element(I, CurrentIteration + 1) = tmp
                    tmp = tmp ^ 2
                    Variance.Element(I, 1) = Variance.Element(I, 1) + tmp
                    tmp = tmp ^ 2 'fourth power
                    If dof > 0 Then
                        ' Files with zero or unreadable dof add to the sum of squares but not to
                        ' this one, so they act as infinite dof.
                        degreesoffreedom.Element(I, 1) = degreesoffreedom.Element(I, 1) + tmp / dof
                    End If

                Next

            Next CurrentIteration

            For I As Integer = 1 To TransformedUnperturbedResult.NRows

                Dim dof As Double = 10000
                If degreesoffreedom.Element(I, 1) > 0 Then
                    ' Effective dof = (sum of u^2)^2 / sum of u^4/dof. Example: deviations 1 and 1
                    ' with dof 4 and 0 give 4 / 0.25 = 16. With no usable dof the default 10000
                    ' stays, and larger values are capped at 10000.
                    dof = Variance.Element(I, 1) ^ 2 / degreesoffreedom.Element(I, 1)
                End If
                If dof > 10000 Then dof = 10000
                ' A one-tailed probability of 1 - ConfidenceProb gives the two-sided coverage
                ' factor; 95% with dof 10000 gives about 1.96.
                Dim P95Value As Double = alglib.invstudenttdistribution(CInt(dof), 1 - ConfidenceProb)

                'delta
                SensitivityTopBudget.Element(I, 1) = P95Value ^ 2 * Variance.Element(I, 1)
            Next


        End If

        'calulate the total error budget
        For I As Integer = 1 To TransformedUnperturbedResult.NRows
            Variance.Element(I, 1) = Math.Sqrt(Variance.Element(I, 1))
            ' After the square roots, Variance holds the root-sum-square deviation and
            ' SensitivityTopBudget the coverage factor times it. Example: deviations 0.3 and 0.4
            ' give 0.5, and with a factor of 1.96 the expanded value is 0.98. With no perturbation
            ' files both stay zero, so columns 7 to 10 equal the unperturbed result.
            SensitivityTopBudget.Element(I, 1) = Math.Sqrt(SensitivityTopBudget.Element(I, 1))

            'transfer sensitivity analysis results to intended location
            myDeviations.Element(I, 1) = Variance.Element(I, 1)

            'initialise the top and bottom error bars with the unperturbed result
            myResult.Element(I, 7) = TransformedUnperturbedResult.Element(I, 1) + Variance.Element(I, 1)
            myResult.Element(I, 8) = TransformedUnperturbedResult.Element(I, 1) - Variance.Element(I, 1)
            myResult.Element(I, 9) = TransformedUnperturbedResult.Element(I, 1) + SensitivityTopBudget.Element(I, 1)
            myResult.Element(I, 10) = TransformedUnperturbedResult.Element(I, 1) - SensitivityTopBudget.Element(I, 1)
            'if a sensitivity analysis sigma is to high (on a log plot) you must change it to not go below minus
            'infinity
            If PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString = "Decibels" Then
                ' Clamping keeps the lower bars non-negative before the dB conversion below.
                If myResult.Element(I, 8) < 0 Then myResult.Element(I, 8) = 0
                If myResult.Element(I, 10) < 0 Then myResult.Element(I, 10) = 0

            End If

            myResult.Element(I, 14) = Variance.Element(I, 1)
            myResult.Element(I, 15) = SensitivityTopBudget.Element(I, 1)
            myResult.Element(I, 16) = -SensitivityTopBudget.Element(I, 1)

        Next I

        If PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString = "Decibels" Then
            ' factor by which the result is changed - power only

            Dim PowerCorrection As Double = 1
            ' These four selections are power-type quantities, and their dB values are halved.
            If SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString = "Power (mW)" Or SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString = "U" Or SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString = "MSG" Or SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString = "Gmax" Then
                PowerCorrection = 1 / 2
            End If

            'vectors with only magnitude result are in decibels
            For J As Integer = 1 To 10
                ' Columns 1 to 10 hold absolute values and are converted directly.
                myResult.Vector(J) = PowerCorrection * Complex_Number_Class.modComplexFunctions.dB(myResult.Vector(J))
            Next J
            'now transform all results into percentage uncertainty (ignore the unperturbed result)
            For J As Integer = 11 To myResult.NCols
                For I As Integer = 1 To TransformedUnperturbedResult.NRows
                    ' Columns 11 and up hold offsets, so adding the unperturbed value and dividing
                    ' by it turns each into a ratio to the result before the dB conversion.
                    ' Example: unperturbed 0.5 and offset 0.05 give 1.1. SmallValues is only ever
                    ' set to True in this sub.
                    myResult.Element(I, J) = Abs((myResult.Element(I, J) + TransformedUnperturbedResult.Element(I, 1)) / TransformedUnperturbedResult.Element(I, 1))
                    If myResult.Element(I, J) > 0.5 Then SmallValues = True
                Next
                'results must not be zeroed - just magnitude is being considered
                myResult.Vector(J) = PowerCorrection * Complex_Number_Class.modComplexFunctions.dB(myResult.Vector(J))
            Next J

            'now transform all results into percentage uncertainty
            For J As Integer = 1 To myDeviations.NCols
                For I As Integer = 1 To TransformedUnperturbedResult.NRows
                    ' The total in column 1 and the per-file columns are turned into ratios the
                    ' same way as myResult columns 11 and up.
                    myDeviations.Element(I, J) = Abs((myDeviations.Element(I, J) + TransformedUnperturbedResult.Element(I, 1)) / TransformedUnperturbedResult.Element(I, 1))
                    If myDeviations.Element(I, J) > 0.5 Then SmallValues = True
                Next
                'results must not be zeroed - just magnitude is being considered
                myDeviations.Vector(J) = PowerCorrection * Complex_Number_Class.modComplexFunctions.dB(myDeviations.Vector(J))
            Next J

        End If

        If PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString = "Phase" Then

            For J As Integer = 1 To myResult.NCols
                For I As Integer = 1 To TransformedUnperturbedResult.NRows

                    ' Every column is checked, including the result and the bar columns.
                    If (myResult.Element(I, J)) > 90 Then SmallValues = True
                Next



            Next J

        End If
        ToolStripProgressBar1.Value = 0
        ToolStripStatusLabel1.Text = "Done."
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Returns four columns per row: mean, sample sigma, upper and lower percentile. NReSample 0
    ''' uses the columns in order; a positive value draws a bootstrap sample seeded by it.
    ''' </summary>
    Private Function MeanSigmaUp95Low95(ByVal PerturbedIn As RealMatrix, ByVal NReSample As Integer, ByVal ConfLimit As String) As RealMatrix

        ' Each resample number gives the same draw on every run; with 0 no draw is made.
        Dim newrnd As New Random(NReSample) 'give Random class a seed value to make results repeatable if neccessary
        '(NReSample is - dependent upon the position in the loop)

        Dim MonteCarloOutput As New RealMatrix(PerturbedIn.NRows, PerturbedIn.NCols, "")
        For CurrentIteration As Integer = 1 To PerturbedIn.NCols

            Dim RandomIteration As Integer = CurrentIteration
            If NReSample > 0 Then
                ' Use resampled value (not the iteration value)
                RandomIteration = CInt(Fix(newrnd.NextDouble * PerturbedIn.NCols) + 1)
                If RandomIteration > PerturbedIn.NCols Then
                    RandomIteration = PerturbedIn.NCols
                End If
            End If
            MonteCarloOutput.Vector(CurrentIteration) = PerturbedIn.Vector(RandomIteration)

        Next CurrentIteration

        'MonteCarloOutput: each column represents the monte carlo iterations

        'now find mean ans sigma

        Dim Mean As New RealMatrix(MonteCarloOutput.NRows, 1, "")
        Dim Sigma As New RealMatrix(MonteCarloOutput.NRows, 1, "")
        Dim Up95 As New RealMatrix(MonteCarloOutput.NRows, 1, "")
        Dim Low95 As New RealMatrix(MonteCarloOutput.NRows, 1, "")
        Dim Result95 As New RealMatrix(MonteCarloOutput.NRows, 4, "")

        For CurrentIteration As Integer = 1 To MonteCarloOutput.NCols
            Mean = Mean + MonteCarloOutput.Vector(CurrentIteration)
        Next CurrentIteration
        For I As Integer = 1 To MonteCarloOutput.NRows
            Mean.Element(I, 1) = Mean.Element(I, 1) / MonteCarloOutput.NCols
        Next
        Result95.Vector(1) = Mean

        For CurrentIteration As Integer = 1 To MonteCarloOutput.NCols
            For I1 As Integer = 1 To MonteCarloOutput.NRows
                Sigma.Element(I1, 1) = Sigma.Element(I1, 1) + (MonteCarloOutput.Element(I1, CurrentIteration) - Mean.Element(I1, 1)) ^ 2
            Next I1
        Next CurrentIteration

        For I1 As Integer = 1 To MonteCarloOutput.NRows
            ' Sample standard deviation with NCols - 1, so at least two columns are needed.
            Sigma.Element(I1, 1) = Math.Sqrt(Sigma.Element(I1, 1) / (MonteCarloOutput.NCols - 1))
        Next

        Result95.Vector(2) = Sigma

        'Now find 2.5% and 97%ile for each coloumn

        Dim TmpMatrix As New RealMatrix(MonteCarloOutput.NCols, 1, "")

        Dim ConfidenceProb As Double = 0.025
        If Complex_Number_Class.modComplexFunctions.IsNumericInternational(ConfLimit) Then
            If Complex_Number_Class.modComplexFunctions.ValInternational(ConfLimit) > 0 And Complex_Number_Class.modComplexFunctions.ValInternational(ConfLimit) <= 100 Then
                ConfidenceProb = 0.5 * (1 - (Complex_Number_Class.modComplexFunctions.ValInternational(ConfLimit) / 100.0))
            End If

        End If

        For i1 As Integer = 1 To MonteCarloOutput.NRows
            For m As Integer = 1 To MonteCarloOutput.NCols
                TmpMatrix.Element(m, 1) = MonteCarloOutput.Element(i1, m)
            Next
            QuickSortRealMatrix(TmpMatrix, 1, MonteCarloOutput.NCols)
            ' CInt rounds. Example: 1000 columns at 0.025 give indices 25 and 975; 4 columns give
            ' 0.1, which rounds to 0, is raised to 1, and gives a high index of 3.
            Dim IdxLowPercent As Integer = CInt(MonteCarloOutput.NCols * ConfidenceProb)
            If IdxLowPercent <= 0 Then IdxLowPercent = 1
            Dim IdxHighPercent As Integer = MonteCarloOutput.NCols - IdxLowPercent
            Up95.Element(i1, 1) = TmpMatrix.Element(IdxHighPercent, 1)
            Low95.Element(i1, 1) = TmpMatrix.Element(IdxLowPercent, 1)
        Next

        Result95.Vector(3) = Up95
        Result95.Vector(4) = Low95
        MeanSigmaUp95Low95 = Result95

    End Function

    ''' <summary>
    ''' This sorts column 1 in place between the inclusive indices, so the caller's matrix is
    ''' changed.
    ''' </summary>
    Private Shared Sub QuickSortRealMatrix(ByRef SortMatrix As RealMatrix, _
    ByVal aLoIdx As Integer, ByVal aHiIdx As Integer)
        ' Sort an array that may be stored with any range of indexes
        Dim IdxLow As Integer = aLoIdx
        Dim IdxHigh As Integer = aHiIdx

        ' Set the pivot as the item located in the middle of the array
        Dim wPivot As Double = SortMatrix.Element((IdxLow + IdxHigh) \ 2, 1)

        Do While (IdxLow <= IdxHigh)
            ' Search the first element that is greater or equal to the
            ' pivot beginning from the left of the array
            Do While SortMatrix.Element(IdxLow, 1) < wPivot
                IdxLow += 1
            Loop

            ' Search the last element that is smaller or equal to the
            ' pivot beginning from the right of the array
            Do While SortMatrix.Element(IdxHigh, 1) > wPivot
                IdxHigh -= 1
            Loop

            ' If one element that is greater than the pivot has been found
            ' itb the left of an element that is smaller than the pivot
            ' then swap them
            If (IdxLow <= IdxHigh) Then
                Dim Temp As Double = SortMatrix.Element(IdxLow, 1)
                SortMatrix.Element(IdxLow, 1) = SortMatrix.Element(IdxHigh, 1)
                SortMatrix.Element(IdxHigh, 1) = Temp
                IdxLow += 1
                IdxHigh -= 1
            End If
        Loop

        ' Tap into the recursive trap in the existing algorithm
        If (IdxLow < aHiIdx) Then
            QuickSortRealMatrix(SortMatrix, IdxLow, aHiIdx)
        End If
        If (IdxHigh > aLoIdx) Then
            QuickSortRealMatrix(SortMatrix, aLoIdx, IdxHigh)
        End If

    End Sub


    'returns the degrees offreedom in the perturbation measurement from column 4 of the
    'xml file that holds the monte carlo description
    Private Function Getdof(ByVal Iteration As Integer) As Double
        Dim myresult As Double = 0
        ' Degrees of freedom come from SubItems(3); missing or non-numeric text returns 0, which
        ' the caller leaves out of the dof sum.
        If flvPerturbedSParams.Items(Iteration - 1).SubItems.Count > 3 Then
            Dim sdof As String
            sdof = flvPerturbedSParams.Items(Iteration - 1).SubItems(3).Text
            If IsNumericInternational(sdof) Then
                myresult = ValInternational(sdof)
            End If
        End If
        Return myresult
    End Function

    Private Function GetComplexVector(ByVal Iteration As Integer, ByVal MonteCarlo As Boolean, ByVal BaseExtension As String) As ComplexMatrix

        Dim CurrentS As New RealMatrix(1, 1, "")

        ''read unperturbed result
        If Iteration = 0 Then
            'reading of a mesurement S-Parameter File
            ReadS(CurrentS, flvMeasSParams.Items(0).SubItems(1))
        ElseIf MonteCarlo Then
            ' List items are zero-based while iteration 0 means the measured file, hence Iteration
            ' - 1.
            ReadS(CurrentS, flvMonteCarloPerturbedSParams.Items(Iteration - 1).SubItems(1))
        Else
            ReadS(CurrentS, flvPerturbedSParams.Items(Iteration - 1).SubItems(1))

        End If

        Dim ColumnIndex As Integer
        ' Each parameter takes a real/imaginary column pair starting at column 2, so selection 0
        ' reads columns 2 and 3. With no selection (-1) the index would be 0 and is moved to 1.
        ColumnIndex = 2 + (2 * SParamSelectComboBox.SelectedIndex)

        If ColumnIndex = 0 Then ColumnIndex = 1
        Dim SParamVector As New ComplexMatrix(CurrentS.NRows, 1)
        Dim FileType As String = (Path.GetExtension(flvMeasSParams.Items(0).SubItems(1).Text)).ToLower
        ' The file type comes from the measured file, even when a perturbed file is being read.
        If ColumnIndex > CurrentS.NCols And FileType.Replace("_binary", "") = ".s2p" Then

            Dim SParamM As New ComplexMatrix(2, 2)
            Dim U As New RealMatrix(CurrentS.NRows, 1, "")
            Dim Gs As New RealMatrix(CurrentS.NRows, 1, "")
            Dim MSG As New RealMatrix(CurrentS.NRows, 1, "")
            Dim Gmax As New RealMatrix(CurrentS.NRows, 1, "")
            Dim tempU As Double
            Dim tempGs As Double
            Dim tempMSG As Double
            Dim tempGmax As Double

            For i As Integer = 1 To CurrentS.NRows 'each row is assumed to be a different frequency
                SParamM = CurrentS.SMatrix(i)
                UFromS(SParamM, tempU, tempGs, tempMSG, tempGmax)
                U.Element(i, 1) = tempU
                Gs.Element(i, 1) = tempGs
                MSG.Element(i, 1) = tempMSG
                Gmax.Element(i, 1) = tempGmax
            Next i

            ' Selections past the last pair of an .s2p file map to derived figures. Example: with
            ' 9 columns, selection 4 gives index 10, offset 1, U; selection 5 gives offset 3, the
            ' |h21| value. Other offsets leave the vector as created.
            Select Case (ColumnIndex - CurrentS.NCols)

                Case 1
                    SParamVector.Vector(1) = CType(U, ComplexMatrix)
                Case 3
                    SParamVector.Vector(1) = CType(Gs, ComplexMatrix)
                Case 5
                    SParamVector.Vector(1) = CType(MSG, ComplexMatrix)
                Case 7
                    SParamVector.Vector(1) = CType(Gmax, ComplexMatrix)
            End Select

        Else
            ' The real part comes from ColumnIndex and the imaginary part from the next column.
            SParamVector.Vector(1) = CType(CurrentS.Vector(ColumnIndex), ComplexMatrix) + toComplex(0, 1) * CurrentS.Vector(ColumnIndex + 1)
        End If

        Return SParamVector
    End Function


    Private Function TransformedVector(ByVal myComplexResult As ComplexMatrix, ByVal myComplexUnpreturbedResult As ComplexMatrix) As RealMatrix

        Dim ComplexResultWithSingElement As New ComplexMatrix(myComplexResult.NRows, 1)

        Dim I As Integer
        Dim MyTransformedVector As New RealMatrix(myComplexResult.NRows, 1, "")
        'Perform the conversion here assumes that equal and opposite phases give the same results
        'Create an absolute value complex vector which has sign removed by normal paired source condition, add it the unperturbed vector
        For I = 1 To myComplexResult.NRows
            'Guard against unperturbed valures that have modulus zero

            If Abs(myComplexUnpreturbedResult.Element(I, 1)) = 0 Then
                ComplexResultWithSingElement.Element(I, 1) = myComplexResult.Element(I, 1)
            Else
                ' Multiplying by |u|/u rotates each value by minus the phase of the unperturbed
                ' value, so the unperturbed value lands on the positive real axis; in-phase and
                ' quadrature are then the components along and across it. A zero-modulus
                ' unperturbed value is left unrotated.
                ComplexResultWithSingElement.Element(I, 1) = myComplexResult.Element(I, 1) * Abs(myComplexUnpreturbedResult.Element(I, 1)) / myComplexUnpreturbedResult.Element(I, 1)
            End If

        Next
        Select Case PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString
            Case "Linear magnitude", "Linear", "Decibels"
                MyTransformedVector = Abs(myComplexResult)
            Case "Phase"

                ' Phase is taken on the rotated value, which stays near zero for small
                ' perturbations, then the unperturbed phase is added back, so results near the
                ' wrap point do not jump; the sum can lie outside the range Phase returns.
                MyTransformedVector = (Phase(ComplexResultWithSingElement) + Phase(myComplexUnpreturbedResult))

            Case "Real part"
                MyTransformedVector = myComplexResult.VectorRealPart(1)

            Case "Imaginary part"
                MyTransformedVector = myComplexResult.VectorImagPart(1)
            Case "In-phase component"
                MyTransformedVector = ComplexResultWithSingElement.VectorRealPart(1)

            Case "Quadrature component"
                MyTransformedVector = ComplexResultWithSingElement.VectorImagPart(1)
        End Select


        Return MyTransformedVector

    End Function

    'this assumes 50Ohm terminations at both ports
    'The Equivalent noise resistance in a of an amplifier in a 50 Ohm system
    'the minimum noise impedance Zopt
    'reference "fundamentals of rf and microwave transistor amplifier design p. 153"

    Private Sub UFromS(ByVal S As ComplexMatrix, ByRef U As Double, ByRef magh21 As Double, ByRef MSG As Double, ByRef Gmax As Double)
        Dim Sinverse As New ComplexMatrix(2, 2)
        Dim Y As New ComplexMatrix(2, 2)
        Dim Z0 As New ComplexMatrix(2, 2)
        Dim U0 As New ComplexMatrix(2, 2)
        Dim InverseS11 As New Complex
        Dim InverseY22 As New Complex
        Dim Dt As New Complex
        Dim h21 As New Complex
        Dim GpX As New Complex
        Dim GammaSQ As New Double
        Dim Gs As Double
        Dim Gopt As Double
        Dim F As Double


        Z0.Element(1, 1) = toComplex(50, 0)
        Z0.Element(2, 1) = toComplex(0, 0)
        Z0.Element(2, 2) = Z0.Element(1, 1)
        Z0.Element(1, 2) = Z0.Element(2, 1)

        U0.Element(1, 1) = toComplex(1, 0)
        U0.Element(2, 1) = toComplex(0, 0)
        U0.Element(2, 2) = U0.Element(1, 1)
        U0.Element(1, 2) = U0.Element(2, 1)

        ' Z0 is 50 on the diagonal and U0 the identity, so this is (I - S)^-1 (I + S) times 50.
        Y = (U0 - S) ^ -1 * (U0 + S) * Z0
        ' Sinverse is the inverse of Y, not of S.
        Sinverse = Y ^ -1

        'Maximum gain
        Dim GmaxX As New Double
        ' This is Mason's unilateral gain form, applied to the matrix Y.
        GmaxX = (Abs(Y.Element(1, 2) - Y.Element(2, 1))) ^ 2 / (4 * (Re(Y.Element(1, 1)) * Re(Y.Element(2, 2)) - Re(Y.Element(1, 2)) * Re(Y.Element(2, 1))))

        Dim MaxUGs As New Double
        MaxUGs = (Abs(Sinverse.Element(1, 2) - Sinverse.Element(2, 1))) ^ 2 / (4 * (Re(Sinverse.Element(1, 1)) * Re(Sinverse.Element(2, 2)) - Re(Sinverse.Element(1, 2)) * Re(Sinverse.Element(2, 1))))

        Dt = S.Element(1, 1) * S.Element(2, 2) - S.Element(1, 2) * S.Element(2, 1)
        Dim KStab As New Double

        KStab = (1 - (Abs(S.Element(1, 1)) ^ 2) - (Abs(S.Element(2, 2)) ^ 2) + (Abs(Dt) ^ 2)) / (2 * (Abs(S.Element(2, 1) * S.Element(1, 2))))


        If KStab > 1000000 Then
            MSG = Abs(S.Element(2, 1) / S.Element(1, 2)) / (2 * KStab)
        ElseIf KStab > 1 Then
            Gmax = Math.Sqrt(KStab * KStab - 1)
            MSG = Abs(S.Element(2, 1) / S.Element(1, 2))
        Else
            Gmax = Abs(KStab - Complex_Number_Class.modComplexFunctions.Sqrt(KStab * KStab - 1))
            MSG = Abs((S.Element(2, 1) / S.Element(1, 2)))
        End If




        'return the responses
        With Sinverse

            'Branch conductance

            InverseS11 = toComplex(1, 0) / .Element(1, 1)
            h21 = InverseS11 * .Element(2, 1)
            magh21 = Abs(h21)
            InverseY22 = toComplex(1, 0) / Y.Element(2, 2)
            GpX = InverseY22 * Y.Element(1, 2)

            'Noise impedance

            GammaSQ = (Abs(h21 + GpX)) ^ 2 / (4 * (Re(InverseS11) * Re(InverseY22) + Im(h21) * Im(GpX)))


            Gs = Abs(h21 / GpX)


            ' Minimum Noise resistance

            Dim Rn As Double
            Rn = Abs(h21) ^ 2 / (4 * Re(InverseS11) * Re(InverseY22) - 2 * Re(h21 * GpX))

            'Noise impedance
            Gopt = 2 * Rn * Abs(GpX / h21)

            ' Noise figure
            F = 2 * Abs(1 - Complex_Number_Class.modComplexFunctions.Sqrt(1 - Gopt * Gopt)) / (Gopt * Gopt) * Rn

        End With
        ' The caller receives U = GmaxX, magh21 = |h21|, MSG = Gs and Gmax = F.
        U = GmaxX
        MSG = Gs
        Gmax = F

    End Sub

    'this method adds a list of frequencies to the smith chart drop-down list SmithFrequency
    Public Sub SmithFrequencySetup(ByVal FreqList As RealMatrix)
        'the frequency selectde in the SmithFrequency combobox will be displayed on a smith chart by the calling process
        SmithFrequency.Items.Clear()
        For I As Integer = 1 To FreqList.NRows
            ' Items follow FreqList row order, so combo index i matches row i + 1.
            SmithFrequency.Items.Add(FreqList.Element(I, 1).ToString & " " & X_Axis_Units)
        Next I
        SmithFrequency.Enabled = True

    End Sub


End Class
