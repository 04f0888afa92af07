Option Strict Off
Option Explicit On
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions

Partial Public Class Measurement
    Inherits System.Windows.Forms.Form
#Region "   Routines to Update Information and Plots"
    ''' <summary>
    ''' NewSmithChart matters only in the Smith-chart view. When False, the chart is not
    ''' re-initialised and the nominal curves are not re-added, but the Monte-Carlo dots and
    ''' ellipses for the current IFreq are still rebuilt and receive the flag themselves. A change
    ''' in the confidence-limit text forces it to True, so every ellipse label is regenerated with
    ''' the new percentage.
    ''' </summary>
    Private Sub UpdatePlot(Optional ByVal NewSmithChart As Boolean = True)
        Dim Nvec As Integer, Nparam As Integer, ColParam As Integer
        ' In the Smith-chart view nfreq is filled with the number of Monte-Carlo list items, not
        ' with a count of frequencies; it sizes the sample matrices and sets the divisors of the
        ' mean and covariance.
        Dim nfreq As Integer
        Dim k As Integer

        ' Cleared on every call, so the warning at the end reflects only what the statistics code
        ' sets during this call.
        SmallValues = False

        ' And does not short-circuit, so both tests run; the routine quits only when the first
        ' measurement entry names no existing file and also carries no Tag, so an entry that has a
        ' Tag is still plotted.
        If Not My.Computer.FileSystem.FileExists(flvMeasSParams.Items(0).SubItems(1).Text) And _
            flvMeasSParams.Items(0).SubItems(1).Tag Is Nothing Then Exit Sub

        '''Q-4. Load the confidence interval
        If myConfidenceLimit <> ConfidenceLimit.Text Then
            ' myConfidenceLimit caches the text used last time; when the user edits it, the whole
            ' Smith chart is rebuilt so the percentage in every ellipse label matches the new
            ' level.
            NewSmithChart = True
            myConfidenceLimit = ConfidenceLimit.Text
        End If

        Dim filex As String
        ' Every Select Case below keys on this lower-cased extension; for example a path ending in
        ' MEAS.S2P_binary gives .s2p_binary, which the next line turns into .s2p, so binary and
        ' text files share one code path.
        filex = System.IO.Path.GetExtension(flvMeasSParams.Items(0).SubItems(1).Text.ToLower)
        filex = filex.Replace("_binary", "")

        '''0. Set the user-defined extension
        Dim BaseExtension As String = BaseExtensionMDIFRealMatrix()
        ' A non-empty MDIF base extension replaces the file's own extension. The Smith view below
        ' is entered for curve choice 10 unless a two-port extension (.s2p, .raw, .switch, .nrm)
        ' is combined with a parameter index above 3; in that case control falls through to the
        ' later branches.
        If BaseExtension <> "" Then filex = BaseExtension

        '''G. Only select S-parameters when plotting different vectors!
        If SelectCurvesComboBox.SelectedIndex = 10 And Not ((filex = ".s2p" Or filex = ".raw" Or filex = ".switch" Or filex = ".nrm") _
            And SParamSelectComboBox.SelectedIndex > 3) Then

            '''1. Read matrix of file numbers: 
            Dim fitmatrix As New RealMatrix(1, 1)
            ' unc holds the legend text of each confidence ellipse, indexed by the real-part
            ' column of its curve, so unc(4) belongs to columns 4 and 5. Each case re-sizes it to
            ' reach the highest column it fills, and the ellipse loop later reads unc(Nvec).
            Dim unc(0) As String
            '''0. Reset the confidence level to 95%
            Dim alf As Double = 0.05
            ' alf is the probability left outside both confidence ellipses. It stays 0.05 unless
            ' the text parses as a number in (0, 100]: 90 gives alf = 0.10, while 0 or 150 keep
            ' 0.05.
            If IsNumericInternational(ConfidenceLimit.Text) Then
                If ValInternational(ConfidenceLimit.Text) > 0 And ValInternational(ConfidenceLimit.Text) <= 100 Then
                    alf = 1 - ValInternational(ConfidenceLimit.Text) / 100
                End If
            End If
            '''A. Define the index
            Dim index As Integer = -1

            '''B. Make a Smith chart and read the file!
            Select Case filex
                ' In a .complex file each column pair after the x axis is one complex vector.
                ' Choosing entry i of the parameter list sets index = 2 + 2i, so entry 0 selects
                ' columns 2 and 3 and entry 1 selects columns 4 and 5; index -1, kept when nothing
                ' is selected, shows every vector.
                Case ".complex"
                    '''2. Find the frequencies
                    If (SParamSelectComboBox.SelectedIndex >= 0) Then index = 2 + 2 * SParamSelectComboBox.SelectedIndex '(note that the frequencies are always the first column!)

                    '''3. Read the Smith Chart
                    ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                    '''4. Initialize graph (if necessary)
                    If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                    '''5. Add the curve
                    ReDim unc(Math.Max(fitmatrix.NCols, 2))
                    ' Nvec walks the real-part columns 2, 4, 6 and so on, and Nvec + 1 is the
                    ' matching imaginary part; the vector number shown is Nvec / 2, so columns 6
                    ' and 7 become Vector 3.
                    For Nvec = 2 To fitmatrix.NCols Step 2
                        ' Without an MDIF template the vectors are numbered; with one, the name is
                        ' taken from the template block chosen by MDIF_BolckNumber at position
                        ' Nvec / 2.
                        If IsNothing(myMDIFtemplate) Then
                            ' A curve is drawn only while the chart is being rebuilt and either
                            ' all vectors are wanted (index < 0) or this is the selected column;
                            ' the label below is stored either way so a later ellipse can use it.
                            If NewSmithChart And (index < 0 Or index = Nvec) Then AddCurveSmith(fitmatrix.Vector(Nvec), fitmatrix.Vector(Nvec + 1), "Vector " & (Nvec / 2).ToString, True, False, False, index)
                            ' With alf = 0.05 the percentage is CInt(95) formatted as 95, giving
                            ' labels such as Vector 2 95% confidence region.
                            unc(Nvec) = "Vector " & (Nvec / 2).ToString & " " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"
                        Else
                            '''A. Read MDIF vector name
                            Dim VectorName As String = myMDIFtemplate.BlockMatrix(MDIF_BolckNumber).getMatrixNames(Nvec / 2)
                            '''B. Add the curve smith
                            If NewSmithChart And (index < 0 Or index = Nvec) Then AddCurveSmith(fitmatrix.Vector(Nvec), fitmatrix.Vector(Nvec + 1), VectorName, True, False, False, index)
                            unc(Nvec) = VectorName & " " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"
                        End If
                    Next Nvec

                ' Single-quantity files (.waveform, .power, .voltage, .current, .variables, .s1p)
                ' hold one complex pair in columns 2 and 3. index is therefore fixed at 2 whatever
                ' the list selection, and only the curve and ellipse labels differ between these
                ' cases.
                Case ".waveform"
                    '''A. Define frequency index (adjust)
                    index = 2
                    ReDim unc(2)
                    '''3. Read the Smith Chart
                    ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                    '''4. Initialize graph (if necessary)
                    If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                    '''5. Add the curve
                    If NewSmithChart Then AddCurveSmith(fitmatrix.Vector(2), fitmatrix.Vector(3), "Temporal waveform", True, False, False, 0)
                    ' unc(2) is the only label these single-quantity cases fill; with index fixed
                    ' at 2, only the ellipse for Nvec = 2 passes the filter in the ellipse loop.
                    unc(2) = "Waveform " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"

                Case ".power"
                    '''A. Define frequency index (adjust)
                    index = 2
                    ReDim unc(2)
                    '''3. Read the Smith Chart
                    ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                    '''4. Initialize graph (if necessary)
                    If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                    '''5. Add the curve
                    If NewSmithChart Then AddCurveSmith(fitmatrix.Vector(2), fitmatrix.Vector(3), "Power (mW)", True, False, False, 0)
                    unc(2) = "Power " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"

                Case ".voltage"
                    '''A. Define frequency index (adjust)
                    index = 2
                    ReDim unc(2)
                    '''3. Read the Smith Chart
                    ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                    '''4. Initialize graph (if necessary)
                    If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                    '''5. Add the curve
                    If NewSmithChart Then AddCurveSmith(fitmatrix.Vector(2), fitmatrix.Vector(3), "Temporal voltage", True, False, False, 0)
                    unc(2) = "Voltage " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"

                Case ".current"
                    '''A. Define frequency index (adjust)
                    index = 2
                    ReDim unc(2)
                    '''3. Read the Smith Chart
                    ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                    '''4. Initialize graph (if necessary)
                    If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                    '''5. Add the curve
                    If NewSmithChart Then AddCurveSmith(fitmatrix.Vector(2), fitmatrix.Vector(3), "Temporal current", True, False, False, 0)
                    unc(2) = "Current " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"

                Case ".variables"
                    '''A. Define frequency index (adjust)
                    index = 2
                    ReDim unc(2)
                    '''3. Read the Smith Chart
                    ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                    '''4. Initialize graph (if necessary)
                    If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                    '''5. Add the curve
                    If NewSmithChart Then AddCurveSmith(fitmatrix.Vector(2), fitmatrix.Vector(3), "Variables", True, False, False, 0)
                    unc(2) = "Variables " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"

                ' A .s1p holds a single reflection coefficient, so it follows the same one-pair
                ' layout under the fixed name S11.
                Case ".s1p"
                    '''A. Define frequency index (adjust)
                    index = 2
                    ReDim unc(2)
                    '''3. Read the Smith Chart
                    ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                    '''4. Initialize graph (if necessary)
                    If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                    '''5. Add the curve
                    If NewSmithChart Then AddCurveSmith(fitmatrix.Vector(2), fitmatrix.Vector(3), "S11", True, False, False, 0)
                    unc(2) = "S11 " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"

                ' These two-port formats share the Touchstone 2-port column order S11, S21, S12,
                ' S22 in columns 2-3, 4-5, 6-7 and 8-9, which is why the labels below are not in
                ' row-by-row order; unc is sized 8 to reach the last real-part column.
                Case ".s2p", ".raw", ".nrm", ".switch"
                    '''A. Define frequency index (adjust)
                    If (SParamSelectComboBox.SelectedIndex >= 0) Then index = 2 + 2 * SParamSelectComboBox.SelectedIndex '(note that the frequencies are always the first column!)
                    ReDim unc(8)

                    '''3. Read the Smith Charts
                    ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                    '''4. Initialize graph (if necessary)
                    If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                    '''5. Add the curves
                    If NewSmithChart And (index < 0 Or index = 2) Then AddCurveSmith(fitmatrix.Vector(2), fitmatrix.Vector(3), _
                                                                                     "S11", True, False, False, index)
                    unc(2) = "S11 " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"
                    ' Each of the four curves is gated by the same test, so parameter entry 1
                    ' (index 4) draws only S21, while all four ellipse labels are still stored.
                    If NewSmithChart And (index < 0 Or index = 4) Then AddCurveSmith(fitmatrix.Vector(4), fitmatrix.Vector(5), _
                                                                                     "S21", True, False, False, index)
                    unc(4) = "S21 " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"
                    If NewSmithChart And (index < 0 Or index = 6) Then AddCurveSmith(fitmatrix.Vector(6), fitmatrix.Vector(7), _
                                                                                     "S12", True, False, False, index)
                    unc(6) = "S12 " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"
                    If NewSmithChart And (index < 0 Or index = 8) Then AddCurveSmith(fitmatrix.Vector(8), fitmatrix.Vector(9), _
                                                                                     "S22", True, False, False, index)
                    unc(8) = "S22 " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"

                Case Else
                    ' Any other extension at least four characters long is tried as a generic
                    ' N-port pattern: for .s3p the text between .s and p is 3, and for .s10p it is
                    ' 10, which becomes nrowxcolumns.
                    If Len(filex) > 3 Then
                        If Strings.Left(filex, 2) = ".s" And Strings.Right(filex, 1) = "p" And IsNumeric(Mid(filex, 3, Len(filex) - 3)) Then
                            Dim nrowxcolumns As Integer = Val(Mid(filex, 3, Len(filex) - 3))

                            '''A. Define frequency index (adjust)
                            If (SParamSelectComboBox.SelectedIndex >= 0) Then index = 2 + 2 * SParamSelectComboBox.SelectedIndex '(note that the frequencies are always the first column!)
                            ' Each of the N × N parameters takes two columns, so the highest
                            ' real-part column is 2N², for example 18 for a .s3p, and unc is sized
                            ' to reach it.
                            ReDim unc(2 * nrowxcolumns * nrowxcolumns)

                            '''B. Read the Smith Charts
                            ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                            '''C. Initialize graph (if necessary)
                            If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                            '''D. Add the curve
                            For Nvec = 1 To nrowxcolumns
                                For Nparam = 1 To nrowxcolumns
                                    ' Parameters are stored row by row: for N = 3, S23 gives 2 ×
                                    ' ((2 − 1) × 3 + 3) = 12, so its real part is column 12 and
                                    ' its imaginary part column 13.
                                    ColParam = 2 * ((Nvec - 1) * nrowxcolumns + Nparam)
                                    If NewSmithChart And (index < 0 Or index = ColParam) Then AddCurveSmith(fitmatrix.Vector(ColParam), fitmatrix.Vector(ColParam + 1), "S" & Nvec.ToString & Nparam.ToString, True, False, False, index)
                                    unc(ColParam) = "S" & Nvec.ToString & Nparam.ToString & " " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"
                                Next
                            Next

                        End If
                        ' The wave-quantity pattern .wNp is tested independently of the .sNp
                        ' pattern above, and its N is parsed the same way.
                        If Strings.Left(filex, 2) = ".w" And Strings.Right(filex, 1) = "p" And IsNumeric(Mid(filex, 3, Len(filex) - 3)) Then
                            Dim nrowxcolumns As Integer = Val(Mid(filex, 3, Len(filex) - 3))

                            '''A. Define frequency index (adjust)
                            If (SParamSelectComboBox.SelectedIndex >= 0) Then index = 2 + 2 * SParamSelectComboBox.SelectedIndex '(note that the frequencies are always the first column!)
                            ' Each block of 4N columns holds, port by port, the a wave (two
                            ' columns) followed by the b wave (two columns); with N blocks the
                            ' largest real-part column is 4N², and unc is sized one above that.
                            ReDim unc(4 * nrowxcolumns * nrowxcolumns + 1)

                            '''B. Read the Smith Charts
                            ReadS(fitmatrix, flvMeasSParams.Items(0).SubItems(1))

                            '''C. Initialize graph (if necessary)
                            If NewSmithChart Then InitializeGraphSmith(MeasurementName.Text, fitmatrix.Vector(1))

                            '''D. Add the curve
                            For Nvec = 1 To nrowxcolumns
                                For Nparam = 1 To nrowxcolumns
                                    ' For N = 2, block Nvec = 2 and port Nparam = 1, the a wave
                                    ' starts at 4 × 0 + 2 + 8 = 10 and the b wave at 12; block 1,
                                    ' port 2 gives 6 and 8.
                                    ColParam = 4 * (Nparam - 1) + 2 + 4 * nrowxcolumns * (Nvec - 1)
                                    If NewSmithChart And (index < 0 Or index = ColParam) Then AddCurveSmith(fitmatrix.Vector(ColParam), fitmatrix.Vector(ColParam + 1), "a" & Nparam.ToString & "_" & Nvec.ToString, True, False, False, index)
                                    unc(ColParam) = "a" & Nparam.ToString & "_" & "1 " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"

                                    ColParam = 4 * (Nparam - 1) + 4 + 4 * nrowxcolumns * (Nvec - 1)
                                    If NewSmithChart And (index < 0 Or index = ColParam) Then AddCurveSmith(fitmatrix.Vector(ColParam), fitmatrix.Vector(ColParam + 1), "b" & Nparam.ToString & "_" & Nvec.ToString, True, False, False, index)
                                    unc(ColParam) = "b" & Nparam.ToString & "_" & "1 " & CInt(100 * (1 - alf)).ToString("##") & "% confidence region"
                                Next
                            Next
                        End If
                    End If
            End Select

            '''F. Read frequencies
            Frequencies.ReDimension(fitmatrix.NRows, 1)
            ' Column 1 of the measurement becomes the shared Frequencies vector that the frequency
            ' selector and IFreq refer to.
            Frequencies = fitmatrix.Vector(1)
            ' IFreq is a 1-based row into Frequencies. If the file has fewer rows than the
            ' previous selection, it is reset to the first row and the selector is moved to match,
            ' with SuspendChangeHandler raised only for the duration of that assignment.
            If IFreq > Frequencies.NRows Then
                SuspendChangeHandler = True
                IFreq = 1
                SmithFrequency.SelectedIndex = 0
                SuspendChangeHandler = False
            End If

            '''2. Read the perturbed vectors and add dots to the curve
            nfreq = flvMonteCarloPerturbedSParams.Items.Count
            ' At least four Monte-Carlo files are needed, because the covariance divides by nfreq
            ' − 1 and the F quantile uses nfreq − 2 degrees of freedom; with three or fewer, only
            ' the nominal curves appear on the chart.
            If nfreq > 3 Then
                '''A. Load the perturbed data
                Dim tempmatrix As New RealMatrix(nfreq, fitmatrix.NCols)
                Dim averagematrix As New RealMatrix(1, fitmatrix.NCols)
                For k = 0 To nfreq - 1
                    Dim matrixk As New RealMatrix(1, 1)
                    ReadS(matrixk, flvMonteCarloPerturbedSParams.Items(k).SubItems(1))

                    '''B. Choose the correct frequency index
                    For Nvec = 1 To fitmatrix.NCols
                        '''A. Populate the temporal matrix
                        tempmatrix.Element(k + 1, Nvec) = matrixk.Element(IFreq, Nvec)
                        '''B. Get the average point
                        averagematrix.Element(1, Nvec) = averagematrix.Element(1, Nvec) + (1 / nfreq) * matrixk.Element(IFreq, Nvec)
                    Next Nvec
                Next k

                '''4. Add points to the smith chart
                AddDotsSmith(fitmatrix, 2, 2, "Nominal solution (no bias)", NewSmithChart, IFreq, index)
                AddDotsSmith(averagematrix, 1, 0, "Monte-Carlo estimate (includes statistical bias)", NewSmithChart, -1, index)
                AddDotsSmith(tempmatrix, 5, 0, "Monte-Carlo simulation", NewSmithChart, -1, index)

                '''5. Add the confidence ellipse
                For Nvec = 2 To fitmatrix.NCols Step 2
                    '''a. Load the covariance matrix
                    Dim C As New RealMatrix(2, 2)
                    Dim iC As New RealMatrix(2, 2)
                    For k = 1 To nfreq
                        C.Element(1, 1) = C.Element(1, 1) + (1 / (nfreq - 1)) * ((tempmatrix.Element(k, Nvec) - averagematrix.Element(1, Nvec)) ^ 2)
                        C.Element(2, 2) = C.Element(2, 2) + (1 / (nfreq - 1)) * ((tempmatrix.Element(k, Nvec + 1) - averagematrix.Element(1, Nvec + 1)) ^ 2)
                        C.Element(1, 2) = C.Element(1, 2) + (1 / (nfreq - 1)) * ((tempmatrix.Element(k, Nvec) - averagematrix.Element(1, Nvec)) * (tempmatrix.Element(k, Nvec + 1) - averagematrix.Element(1, Nvec + 1)))
                    Next k
                    ' Only the upper off-diagonal term is accumulated; copying it down keeps C
                    ' symmetric before it is inverted.
                    C.Element(2, 1) = C.Element(1, 2)
                    iC = C ^ -1

                    ''''B. Now find the Mahalanobis distance from each point to the average!
                    Dim md As New RealMatrix(nfreq, 1)
                    For k = 1 To nfreq
                        Dim temp As New RealMatrix(2, 1)
                        Dim tempT As New RealMatrix(1, 2)
                        Dim mdk As New RealMatrix(1, 1)
                        '''___A. Define the covariance matrix
                        temp.Element(1, 1) = tempmatrix.Element(k, Nvec) - averagematrix.Element(1, Nvec)
                        temp.Element(2, 1) = tempmatrix.Element(k, Nvec + 1) - averagematrix.Element(1, Nvec + 1)
                        '''___B. Calculate the transposed value
                        tempT.Element(1, 1) = tempmatrix.Element(k, Nvec) - averagematrix.Element(1, Nvec)
                        tempT.Element(1, 2) = tempmatrix.Element(k, Nvec + 1) - averagematrix.Element(1, Nvec + 1)
                        '''___C. Do the regression!
                        mdk = tempT * iC * temp
                        md.Element(k, 1) = mdk.Element(1, 1)
                    Next k

                    '''C. Find the optimal ellipse
                    Dim mdsorted As RealMatrix = New RealMatrix(nfreq, 1)
                    ' Sorting a copy leaves md in sample order while mdsorted is sorted ascending
                    ' over rows 1 to nfreq.
                    mdsorted.Fill(md)
                    QuickSortRealMatrix(mdsorted, 1, nfreq)
                    ' The nonparametric threshold is the empirical 1 − alf quantile of the
                    ' distances: with 1000 files and alf = 0.05, imin = 50 and imax = 950, so the
                    ' 950th smallest distance is used. imin is kept at least 1, so with 10 files
                    ' CInt(0.5) = 0 is raised to 1 and the 9th value is used.
                    Dim imin As Integer = CInt(nfreq * alf)
                    If imin <= 0 Then imin = 1
                    Dim imax As Integer = nfreq - imin
                    Dim nonparametriccond = mdsorted.Element(imax, 1)
                    Dim VonMisesCutoff As Double
                    '''___I. 2-F distribution
                    VonMisesCutoff = alglib.invfdistribution(2, (nfreq - 2), alf)
                    '''___I. Define the von Mises distribution as:
                    ''<b> The von Mises distribution </b>
                    ''
                    ''If \f$ \lambda_f \f$ is F-distributed with p and n-p degrees of freedom at a confidence level \f$ 1-\alpha \f$, we now use the fact that,
                    ''at any confidence level, the Mahalanobis distance:
                    ''
                    ''\f$ \|| \sqrt{ \Sigma |  ^{-1} ( \mathbf{x}^{avg} - \mathbf{x}^i ) } \|| \f$
                    ''
                    ''is F-distributed with \f$ p \f$ and \f$ n-p \f$ degrees of freedom.  Therefore, the term
                    ''
                    ''\f$ (n-1) \frac{p}{n-p} \lambda_f( p , n-p | 1-\alpha) \f$
                    ''
                    ''can be used to calculate the F-distribution obtained from error propagation
                    Dim vonMisesCond = (nfreq - 1) * ((2) / (nfreq - 2)) * VonMisesCutoff

                    '''D. Now set up the Elipse
                    Dim xelipse As New RealMatrix(401, 1)
                    Dim yelipse As New RealMatrix(401, 1)
                    ' Both ellipses are computed from the same Monte-Carlo mean and covariance
                    ' into the same 401-point buffers; only the squared-distance threshold
                    ' differs, nonparametriccond from the sorted samples and vonMisesCond from the
                    ' F distribution.
                    Elipse(averagematrix.Element(1, Nvec), averagematrix.Element(1, Nvec + 1), C, xelipse, yelipse, nonparametriccond)
                    ' Ellipses obey the same index filter as the curves and take their legend from
                    ' unc(Nvec), with a suffix naming the method.
                    If index < 0 Or index = Nvec Then AddCurveSmith(xelipse, yelipse, unc(Nvec) & " (nonparametric)", NewSmithChart, True, False, -1)
                    Elipse(averagematrix.Element(1, Nvec), averagematrix.Element(1, Nvec + 1), C, xelipse, yelipse, vonMisesCond)
                    If index < 0 Or index = Nvec Then AddCurveSmith(xelipse, yelipse, unc(Nvec) & " (Gaussian)", NewSmithChart, True, True, -1)
                Next Nvec '(Loop ends here)
            End If '(If statement ends here)

        ElseIf PlotTypeComboBox.SelectedIndex >= 0 And SParamSelectComboBox.SelectedIndex >= 0 And SelectCurvesComboBox.SelectedIndex = 11 Then
            '''H. Histogram at the selected frequency
            Dim NBins As Integer = 20
            If IsNumericInternational(HistogramBins.Text) Then
                If ValInternational(HistogramBins.Text) > 2 Then
                    NBins = CInt(ValInternational(HistogramBins.Text))
                End If
            End If

            '''A. Read the frequencies
            Dim measmatrix As New RealMatrix(1, 1)
            ReadS(measmatrix, flvMeasSParams.Items(0).SubItems(1))
            Frequencies.ReDimension(measmatrix.NRows, 1)
            Frequencies = measmatrix.Vector(1)
            ' IFreq follows the selector's current entry, made 1-based and at least 1.
            ' SmithFrequencySetup receives the freshly read axis; the selection is then clamped to
            ' the row count and written back, with SuspendChangeHandler raised around each
            ' assignment.
            IFreq = SmithFrequency.SelectedIndex + 1
            If IFreq < 1 Then IFreq = 1
            SmithFrequencySetup(Frequencies)
            If IFreq > Frequencies.NRows Then
                SuspendChangeHandler = True
                IFreq = 1
                SmithFrequency.SelectedIndex = 0
                SuspendChangeHandler = False
            End If
            SuspendChangeHandler = True
            SmithFrequency.SelectedIndex = IFreq - 1
            SuspendChangeHandler = False
            ' DoEvents lets pending window messages, such as repainting the selector, run before
            ' the Monte-Carlo files are read.
            Application.DoEvents()

            '''B. Make sure that there are enough Monte-Carlo simulations
            Dim NMonteCarlo As Integer = flvMonteCarloPerturbedSParams.Items.Count
            ' Fewer than four Monte-Carlo files ends the routine with a message before any graph
            ' is initialised, so nothing is redrawn.
            If NMonteCarlo < 4 Then
                MsgBox("Not enough Monte-Carlo Simulations to build a histogram!", MsgBoxStyle.Exclamation, "Corrected Measurement")
                Exit Sub
            End If
            ToolStripProgressBar1.Value = 0
            ToolStripStatusLabel1.Text = "Creating histogram."
            Application.DoEvents()

            '''C. Get the statistics
            Dim Stats As New RealMatrix(Frequencies.NRows, 25)
            Dim StdUnc As New RealMatrix(Frequencies.NRows, 10)
            GetMeanStdUnc95Percent(Stats, StdUnc, False)
            Dim xNominal As New RealMatrix(2, 1)
            ' Every marker is a two-point vertical segment: its x value is repeated, and the
            ' shared yVertical runs from 0 to a height set while the bins are filled.
            Dim yVertical As New RealMatrix(2, 1)
            xNominal.Element(1, 1) = Stats.Element(IFreq, 1)
            xNominal.Element(2, 1) = xNominal.Element(1, 1)
            yVertical.Element(1, 1) = 0
            ' The marker height starts at 1.25 and is raised to a quarter of the tallest bin, so a
            ' bin holding 40 samples makes the lines reach 10.
            yVertical.Element(2, 1) = 1.25
            Dim xAverage As New RealMatrix(2, 1)
            xAverage.Element(1, 1) = Stats.Element(IFreq, 2)
            xAverage.Element(2, 1) = xAverage.Element(1, 1)
            Dim xMCUpper As New RealMatrix(2, 1)
            xMCUpper.Element(1, 1) = Stats.Element(IFreq, 5)
            xMCUpper.Element(2, 1) = xMCUpper.Element(1, 1)
            Dim xMCLower As New RealMatrix(2, 1)
            xMCLower.Element(1, 1) = Stats.Element(IFreq, 6)
            xMCLower.Element(2, 1) = xMCLower.Element(1, 1)
            Dim xNominalPlusSensUnc As New RealMatrix(2, 1)
            xNominalPlusSensUnc.Element(1, 1) = Stats.Element(IFreq, 7)
            xNominalPlusSensUnc.Element(2, 1) = xNominalPlusSensUnc.Element(1, 1)
            Dim xNominalMinusSensUnc As New RealMatrix(2, 1)
            xNominalMinusSensUnc.Element(1, 1) = Stats.Element(IFreq, 8)
            xNominalMinusSensUnc.Element(2, 1) = xNominalMinusSensUnc.Element(1, 1)
            Dim xSensUpper As New RealMatrix(2, 1)
            xSensUpper.Element(1, 1) = Stats.Element(IFreq, 9)
            xSensUpper.Element(2, 1) = xSensUpper.Element(1, 1)
            Dim xSensLower As New RealMatrix(2, 1)
            xSensLower.Element(1, 1) = Stats.Element(IFreq, 10)
            xSensLower.Element(2, 1) = xSensLower.Element(1, 1)
            ' SensUnc is the gap between the nominal column and the
            ' nominal-plus-standard-uncertainty column, i.e. the sensitivity-analysis standard
            ' uncertainty that sets the width of the reference curve drawn at the end.
            Dim SensUnc As Double = Abs(xNominalPlusSensUnc.Element(1, 1) - xNominal.Element(1, 1))

            '''D. Read the nominal vector
            Dim NominalVector As New ComplexMatrix(measmatrix.NRows, 1)
            ' With 0 and True, GetComplexVector returns the nominal vector of the selected
            ' parameter; the Monte-Carlo loop asks for 1 to NMonteCarlo with the same flag, and
            ' the sensitivity loop passes False.
            NominalVector = GetComplexVector(0, True, filex)
            Dim dBFactor As Double = 1
            ' For Power (mW), U, MSG and Gmax the dB conversion is scaled by 0.5; the same factor
            ' is applied to every Monte-Carlo value, so nominal and samples stay on one scale.
            If SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString = "Power (mW)" Or SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString = "U" Or _
                SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString = "MSG" Or SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString = "Gmax" Then
                dBFactor = 0.5
            End If
            Dim NominalTransformed As New RealMatrix(NominalVector.NRows, 1)
            ' The nominal vector is passed as its own reference; Monte-Carlo and perturbed vectors
            ' are later transformed with the nominal as reference, so all values pass through the
            ' same transformation.
            NominalTransformed = TransformedVector(NominalVector, NominalVector)
            If PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString = "Decibels" Then
                NominalTransformed = dBFactor * dB(NominalTransformed)
            End If

            '''E. Read the Monte-Carlo values at the selected frequency
            Dim MCValues As New RealMatrix(NMonteCarlo, 1)
            Dim MCVector As New RealMatrix(measmatrix.NRows, 1)
            Dim MaxValue As Double = 0
            Dim MinValue As Double = 0
            ' Only row IFreq of each transformed Monte-Carlo vector is kept, giving one sample per
            ' file, and the extremes are tracked as samples arrive so the bins can span the
            ' observed range.
            For k = 0 To NMonteCarlo - 1
                MCVector = TransformedVector(GetComplexVector(k + 1, True, filex), NominalVector)
                If PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString = "Decibels" Then
                    MCVector = dBFactor * dB(MCVector)
                End If
                MCValues.Element(k + 1, 1) = MCVector.Element(IFreq, 1)
                ' The first sample seeds both extremes, so their starting value of 0 never widens
                ' the range.
                If k = 0 Then
                    MaxValue = MCValues.Element(k + 1, 1)
                    MinValue = MaxValue
                Else
                    If MCValues.Element(k + 1, 1) > MaxValue Then MaxValue = MCValues.Element(k + 1, 1)
                    If MCValues.Element(k + 1, 1) < MinValue Then MinValue = MCValues.Element(k + 1, 1)
                End If
            Next k

            '''F. Build the histogram
            Dim BinCenters As New RealMatrix(NBins, 1)
            Dim BinCounts As New RealMatrix(NBins, 1)
            For iBin As Integer = 1 To NBins
                ' NBins centres run evenly from MinValue to MaxValue inclusive with step (max −
                ' min)/(NBins − 1); with min 0, max 19 and 20 bins the centres are 0, 1, …, 19 and
                ' each bin spans its centre ± 0.5.
                BinCenters.Element(iBin, 1) = MinValue + (MaxValue - MinValue) * (iBin - 1) / (NBins - 1)
            Next
            For iSample As Integer = 1 To NMonteCarlo
                Dim iSelected As Integer = 1
                For iBin As Integer = 1 To NBins
                    ' A sample goes to the last bin whose lower edge, centre minus half a step, it
                    ' reaches. With centres 0 to 19, 3.4 clears 2.5 but not 3.5 and lands in the
                    ' bin centred on 3, while 3.5 lands in the one centred on 4. MinValue is the
                    ' first centre, so every sample finds a bin; equal samples give a zero step
                    ' and all land in the last bin.
                    If MCValues.Element(iSample, 1) >= BinCenters.Element(iBin, 1) - 0.5 * (BinCenters.Element(2, 1) - BinCenters.Element(1, 1)) Then
                        iSelected = iBin
                    End If
                Next
                If PlotProbabilityDensityFunctionToolStripMenuItem.Checked Then
                    ' In density mode each sample adds 1/(N × width), so the bar areas sum to 1;
                    ' with 100 samples and width 0.02 each sample adds 0.5. Otherwise plain counts
                    ' are kept.
                    BinCounts.Element(iSelected, 1) = BinCounts.Element(iSelected, 1) + 1 / (NMonteCarlo * Abs(BinCenters.Element(2, 1) - BinCenters.Element(1, 1)))
                Else
                    BinCounts.Element(iSelected, 1) = BinCounts.Element(iSelected, 1) + 1
                End If
                If yVertical.Element(2, 1) < 0.25 * BinCounts.Element(iSelected, 1) Then
                    yVertical.Element(2, 1) = 0.25 * BinCounts.Element(iSelected, 1)
                End If
            Next

            '''G. Define the units
            Dim Units As String = "dB"
            Select Case PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString
                Case "Linear magnitude", "Linear"
                    Units = "linear magnitude"
                Case "Decibels"
                    Units = "dB"
                Case "Phase"
                    Units = "degrees"
                Case "Real part"
                    Units = "real part"
                Case "Imaginary part"
                    Units = "imaginary part"
                Case "In-phase component"
                    Units = "in-phase component"
                Case "Quadrature component"
                    Units = "quadrature component"
            End Select
            ' The y label follows the density menu item, the same switch that chose how the bins
            ' were filled.
            Dim YLabel As String = "Number of Occurrences"
            If PlotProbabilityDensityFunctionToolStripMenuItem.Checked Then YLabel = "Probability Density Function"

            '''H. Plot the histogram
            InitializeGraphFP(SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString & " (" & Units & ")", YLabel, MeasurementName.Text, True, 0, 0)
            If PlotProbabilityDensityFunctionToolStripMenuItem.Checked Then YLabel = "Monte-Carlo pdf estimate"
            ' Bin centres and heights are drawn first as markers; xHist and yHist then draw the
            ' stepped outline of the same counts.
            AddCurveFP(BinCenters, BinCounts, YLabel, 0, 8, False, False)
            ' The outline has 2·NBins + 4 points: at each end one point a full step and one half a
            ' step beyond the outer centre at height 0, plus a left and right edge for every bin
            ' at its count; 20 bins give 44 points.
            Dim xHist As New RealMatrix(2 * BinCenters.NRows + 4, 1)
            Dim yHist As New RealMatrix(2 * BinCenters.NRows + 4, 1)
            xHist.Element(1, 1) = BinCenters.Element(1, 1) - (BinCenters.Element(2, 1) - BinCenters.Element(1, 1))
            xHist.Element(2, 1) = BinCenters.Element(1, 1) - 0.5 * (BinCenters.Element(2, 1) - BinCenters.Element(1, 1))
            xHist.Element(xHist.NRows, 1) = BinCenters.Element(BinCenters.NRows, 1) + (BinCenters.Element(2, 1) - BinCenters.Element(1, 1))
            xHist.Element(xHist.NRows - 1, 1) = BinCenters.Element(BinCenters.NRows, 1) + 0.5 * (BinCenters.Element(2, 1) - BinCenters.Element(1, 1))
            ' Bar i occupies points 2i + 1 and 2i + 2, its left and right edges at its height, so
            ' neighbouring bars join through vertical steps and the first bar rises from point 2.
            For iBin As Integer = 1 To BinCenters.NRows
                xHist.Element(2 * iBin + 1, 1) = BinCenters.Element(iBin, 1) - 0.5 * (BinCenters.Element(2, 1) - BinCenters.Element(1, 1))
                yHist.Element(2 * iBin + 1, 1) = BinCounts.Element(iBin, 1)
                xHist.Element(2 * iBin + 2, 1) = BinCenters.Element(iBin, 1) + 0.5 * (BinCenters.Element(2, 1) - BinCenters.Element(1, 1))
                yHist.Element(2 * iBin + 2, 1) = BinCounts.Element(iBin, 1)
            Next
            AddCurveFP(xHist, yHist, "", 0, 0, False, True)
            AddCurveFP(xNominal, yVertical, "Nominal value", 1, 0, False, True)
            AddCurveFP(xAverage, yVertical, "Monte-Carlo average", 2, 0, False, True)
            ' The Monte-Carlo upper and lower limits share the same first numeric argument; the
            ' lower one gets a single-space label.
            AddCurveFP(xMCUpper, yVertical, "Monte-Carlo " & ConfidenceLimit.Text & " % confidence interval", 3, 0, False, True)
            AddCurveFP(xMCLower, yVertical, " ", 3, 0, False, True)

            '''I. Effective degrees of freedom from the sensitivity analysis
            Dim NPerturbed As Integer = flvPerturbedSParams.Items.Count
            Dim SumVar As Double, SumVar2 As Double, SumVar2dof As Double, EffectiveDof As Double
            SumVar = 0
            SumVar2 = 0
            SumVar2dof = 0
            For iPert As Integer = 1 To NPerturbed
                Dim PerturbedVector As RealMatrix = TransformedVector(GetComplexVector(iPert, False, filex), NominalVector)
                Dim dof As Double = Getdof(iPert)
                Dim Variance As Double = Abs(PerturbedVector.Element(IFreq, 1) - NominalTransformed.Element(IFreq, 1)) ^ 2
                SumVar += Variance
                Variance = Variance ^ 2
                SumVar2 += Variance
                ' Items whose dof is zero or negative still add to SumVar but not to the
                ' denominator, so they count as if their degrees of freedom were infinite.
                If dof > 0 Then SumVar2dof += Variance / dof
            Next
            EffectiveDof = 10000
            ' EffectiveDof = (Σu²)² / Σ(u⁴/ν), where the denominator only counts items with ν > 0.
            ' For example, two equal contributions with ν = 10 and 30 give 4/(1/10 + 1/30) = 30.
            ' If no item has a positive ν, the value stays at 10000.
            If SumVar2dof > 0 Then EffectiveDof = SumVar ^ 2 / SumVar2dof

            '''J. Distributions from the sensitivity analysis
            Dim xCurve As New RealMatrix(1000, 1)
            Dim yStudent As New RealMatrix(1000, 1)
            Dim yGauss As New RealMatrix(1000, 1)
            ' The curve range covers the histogram outline and is widened when needed to at least
            ' nominal ± 2·SensUnc, so the reference curve is not cut off near its centre.
            Dim xMax As Double = xHist.Element(xHist.NRows, 1)
            If xMax < xNominal.Element(1, 1) + 2 * SensUnc Then xMax = xNominal.Element(1, 1) + 2 * SensUnc
            Dim xMin As Double = xHist.Element(1, 1)
            If xMin > xNominal.Element(1, 1) - 2 * SensUnc Then xMin = xNominal.Element(1, 1) - 2 * SensUnc
            For iPoint As Integer = 1 To xCurve.NRows
                ' 1000 evenly spaced x values from xMin to xMax, both included.
                xCurve.Element(iPoint, 1) = xMin + (iPoint - 1) * (xMax - xMin) / (xCurve.NRows - 1)
                If PlotProbabilityDensityFunctionToolStripMenuItem.Checked Then
                    ' In density mode the Gaussian is the normal pdf centred on the nominal value
                    ' with standard deviation SensUnc. The Student-t curve is the t pdf with
                    ' EffectiveDof degrees of freedom, evaluated at tPoint, the distance from
                    ' nominal in units of SensUnc, scaled by 1/SensUnc and normalised by
                    ' 1/(√ν·B(½, ν/2)).
                    yGauss.Element(iPoint, 1) = 1 / (SensUnc * Math.Sqrt(2 * Math.PI)) * Math.Exp(-(xCurve.Element(iPoint, 1) - xNominal.Element(1, 1)) ^ 2 / (2 * SensUnc * SensUnc))
                    Dim tPoint As Double = Math.Abs(xCurve.Element(iPoint, 1) - xNominal.Element(1, 1)) / SensUnc
                    yStudent.Element(iPoint, 1) = 1 / SensUnc * (1 / (Math.Sqrt(EffectiveDof) * alglib.beta(0.5, EffectiveDof / 2))) * (1 + tPoint * tPoint / EffectiveDof) ^ (-(EffectiveDof + 1) / 2)
                Else
                    ' In count mode both curves are multiplied by NMonteCarlo × bin width so their
                    ' height matches counts per bin; 500 samples with width 0.1 scale the pdf by
                    ' 50.
                    yGauss.Element(iPoint, 1) = NMonteCarlo * Abs(BinCenters.Element(2, 1) - BinCenters.Element(1, 1)) / (SensUnc * Math.Sqrt(2 * Math.PI)) * Math.Exp(-(xCurve.Element(iPoint, 1) - xNominal.Element(1, 1)) ^ 2 / (2 * SensUnc * SensUnc))
                    Dim tPoint As Double = Math.Abs(xCurve.Element(iPoint, 1) - xNominal.Element(1, 1)) / SensUnc
                    yStudent.Element(iPoint, 1) = NMonteCarlo * Abs(BinCenters.Element(2, 1) - BinCenters.Element(1, 1)) / SensUnc * (1 / (Math.Sqrt(EffectiveDof) * alglib.beta(0.5, EffectiveDof / 2))) * (1 + tPoint * tPoint / EffectiveDof) ^ (-(EffectiveDof + 1) / 2)
                End If
            Next
            Dim StudentLabel As String = "Student-t dist. with infinite dof from sens. analysis"
            ' Below 1000 effective degrees of freedom the Student-t curve is drawn with its dof in
            ' the label; otherwise, including the default 10000 when no item has positive dof, the
            ' Gaussian curve is drawn instead.
            If EffectiveDof < 1000 Then
                StudentLabel = "Student-t dist. with " & EffectiveDof.ToString & " dof from sens. analysis"
                AddCurveFP(xCurve, yStudent, StudentLabel, 3, 0, False, True)
            Else
                AddCurveFP(xCurve, yGauss, "Gaussian distribution from sensitivity analysis", 3, 0, False, True)
            End If
            ' The frequency selector is left enabled, so another frequency can be picked for the
            ' histogram.
            SmithFrequency.Enabled = True

        ElseIf PlotTypeComboBox.SelectedIndex >= 0 And SParamSelectComboBox.SelectedIndex >= 0 And SelectCurvesComboBox.SelectedIndex >= 1 And SelectCurvesComboBox.SelectedIndex < 10 Then
            '''I. Uncertainty curves
            Dim xmatrix As New RealMatrix(1, 1)
            ReadS(xmatrix, flvMeasSParams.Items(0).SubItems(1))
            ' Curve choices 1 to 9 plot statistics against the x axis. Stats has 25 columns per
            ' frequency row, and StdUnc holds the total in column 1 and one column per perturbed
            ' item after it, as the budget plot reads them.
            Dim Stats As New RealMatrix(xmatrix.NRows, 25)
            Dim StdUnc As New RealMatrix(xmatrix.NRows, 10)
            Dim Resample As Boolean = False
            ' PlotCurve(i) selects Stats column i; entry 0 is unused and all entries start False.
            Dim PlotCurve(25) As Boolean
            Dim PlotUncBudget As Boolean = False
            Dim Units As String

            '''A. Select the curves
            Select Case SelectCurvesComboBox.SelectedIndex
                ' Choice 1 shows the nominal with sensitivity ± standard uncertainty (7, 8) and
                ' sensitivity interval limits (9, 10).
                Case 1
                    PlotCurve(1) = True
                    PlotCurve(7) = True
                    PlotCurve(8) = True
                    PlotCurve(9) = True
                    PlotCurve(10) = True
                ' Choice 2 shows the nominal, the Monte-Carlo mean, Monte-Carlo ± standard
                ' uncertainty (3, 4) and Monte-Carlo interval limits (5, 6).
                Case 2
                    PlotCurve(1) = True
                    PlotCurve(2) = True
                    PlotCurve(3) = True
                    PlotCurve(4) = True
                    PlotCurve(5) = True
                    PlotCurve(6) = True
                ' Choice 3 sets the two kinds of standard uncertainty side by side around nominal
                ' and mean; choice 4 does the same for the interval limits.
                Case 3
                    PlotCurve(1) = True
                    PlotCurve(2) = True
                    PlotCurve(3) = True
                    PlotCurve(4) = True
                    PlotCurve(7) = True
                    PlotCurve(8) = True
                Case 4
                    PlotCurve(1) = True
                    PlotCurve(2) = True
                    PlotCurve(5) = True
                    PlotCurve(6) = True
                    PlotCurve(9) = True
                    PlotCurve(10) = True
                ' Choices 5 to 7 show bias and convergence columns 11 to 25 and set Resample,
                ' which is handed to GetMeanStdUnc95Percent together with Stats and StdUnc.
                Case 5
                    PlotCurve(25) = True
                    PlotCurve(17) = True
                    PlotCurve(18) = True
                    Resample = True
                Case 6
                    PlotCurve(11) = True
                    PlotCurve(14) = True
                    PlotCurve(19) = True
                    PlotCurve(20) = True
                    Resample = True
                Case 7
                    PlotCurve(12) = True
                    PlotCurve(13) = True
                    PlotCurve(15) = True
                    PlotCurve(16) = True
                    PlotCurve(21) = True
                    PlotCurve(22) = True
                    PlotCurve(23) = True
                    PlotCurve(24) = True
                    Resample = True
                ' Choice 8 shows columns 1 to 10 together.
                Case 8
                    PlotCurve(1) = True
                    PlotCurve(2) = True
                    PlotCurve(3) = True
                    PlotCurve(4) = True
                    PlotCurve(5) = True
                    PlotCurve(6) = True
                    PlotCurve(7) = True
                    PlotCurve(8) = True
                    PlotCurve(9) = True
                    PlotCurve(10) = True
                ' Choice 9 selects no Stats column and plots the StdUnc budget instead.
                Case 9
                    PlotUncBudget = True
            End Select

            '''B. Get the statistics
            GetMeanStdUnc95Percent(Stats, StdUnc, Resample)

            '''C. Define the units
            Units = "dB"
            Select Case PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString
                Case "Linear magnitude", "Linear"
                    Units = "linear magnitude"
                Case "Decibels"
                    Units = "dB"
                Case "Phase"
                    Units = "degrees"
                Case "Real part"
                    Units = "real part"
                Case "Imaginary part"
                    Units = "imaginary part"
                Case "In-phase component"
                    Units = "in-phase component"
                Case "Quadrature component"
                    Units = "quadrature component"
            End Select

            '''D. Plot the curves
            InitializeGraphFP(X_Axis_Label, SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString & " (" & Units & ")", MeasurementName.Text, False, 0, 0)
            ' Each selected column is drawn against the measurement file's x values; paired upper
            ' and lower curves pass the same first numeric argument (3, 1, 5, 6 or 7).
            If PlotCurve(1) Then AddCurveFP(xmatrix, Stats.Vector(1), "Nominal solution (no bias)", 0, 0, False, True)
            If PlotCurve(2) Then AddCurveFP(xmatrix, Stats.Vector(2), "Monte-Carlo estimate (includes statistical bias)", 2, 0, False, True)
            If PlotCurve(3) Then AddCurveFP(xmatrix, Stats.Vector(3), "Monte-Carlo estimate + standard uncertainty", 3, -1, False, True)
            If PlotCurve(4) Then AddCurveFP(xmatrix, Stats.Vector(4), "Monte-Carlo estimate - standard uncertainty", 3, -1, False, True)
            If PlotCurve(5) Then AddCurveFP(xmatrix, Stats.Vector(5), "Monte-Carlo upper " & ConfidenceLimit.Text & "% confidence interval", 1, -1, False, True)
            If PlotCurve(6) Then AddCurveFP(xmatrix, Stats.Vector(6), "Monte-Carlo lower " & ConfidenceLimit.Text & "% confidence interval", 1, -1, False, True)
            If PlotCurve(7) Then AddCurveFP(xmatrix, Stats.Vector(7), "Nominal solution + sensitivity-analysis standard uncertainty", 3, -1, False, True)
            If PlotCurve(8) Then AddCurveFP(xmatrix, Stats.Vector(8), "Nominal solution - sensitivity-analysis standard uncertainty", 3, -1, False, True)
            If PlotCurve(9) Then AddCurveFP(xmatrix, Stats.Vector(9), "Sensitivity-analysis upper " & ConfidenceLimit.Text & "% confidence interval", 1, -1, False, True)
            If PlotCurve(10) Then AddCurveFP(xmatrix, Stats.Vector(10), "Sensitivity-analysis lower " & ConfidenceLimit.Text & "% confidence interval", 1, -1, False, True)
            If PlotCurve(11) Then AddCurveFP(xmatrix, Stats.Vector(11), "Monte-Carlo estimated std unc", 3, -1, False, True)
            If PlotCurve(12) Then AddCurveFP(xmatrix, Stats.Vector(12), "Monte-Carlo estimated upper limit of " & ConfidenceLimit.Text & "% confidence interval", 1, -1, False, True)
            If PlotCurve(13) Then AddCurveFP(xmatrix, Stats.Vector(13), "Monte-Carlo estimated lower limit of " & ConfidenceLimit.Text & "% confidence interval", 1, -1, False, True)
            If PlotCurve(14) Then AddCurveFP(xmatrix, Stats.Vector(14), "Sensitivity-analysis estimated std unc", 3, -1, False, True)
            If PlotCurve(15) Then AddCurveFP(xmatrix, Stats.Vector(15), "Sensitivity-analysis estimated upper limit of " & ConfidenceLimit.Text & "% confidence interval", 1, -1, False, True)
            If PlotCurve(16) Then AddCurveFP(xmatrix, Stats.Vector(16), "Sensitivity-analysis estimated lower limit of " & ConfidenceLimit.Text & "% confidence interval", 1, -1, False, True)
            If PlotCurve(17) Then AddCurveFP(xmatrix, Stats.Vector(17), ResampleConfInterval.Text & "% upper confidence interval for statistical bias", 1, -1, False, True)
            If PlotCurve(18) Then AddCurveFP(xmatrix, Stats.Vector(18), ResampleConfInterval.Text & "% lower confidence interval for statistical bias", 1, -1, False, True)
            If PlotCurve(19) Then AddCurveFP(xmatrix, Stats.Vector(19), ResampleConfInterval.Text & "% upper confidence interval for convergence of Monte-Carlo std unc", 5, -1, False, True)
            If PlotCurve(20) Then AddCurveFP(xmatrix, Stats.Vector(20), ResampleConfInterval.Text & "% lower confidence interval for convergence of Monte-Carlo std unc", 5, -1, False, True)
            If PlotCurve(21) Then AddCurveFP(xmatrix, Stats.Vector(21), ResampleConfInterval.Text & "% upper confidence interval for convergence of Monte-Carlo upper limit", 6, -1, False, True)
            If PlotCurve(22) Then AddCurveFP(xmatrix, Stats.Vector(22), ResampleConfInterval.Text & "% lower confidence interval for convergence of Monte-Carlo upper limit", 6, -1, False, True)
            If PlotCurve(23) Then AddCurveFP(xmatrix, Stats.Vector(23), ResampleConfInterval.Text & "% upper confidence interval for convergence of Monte-Carlo lower limit", 7, -1, False, True)
            If PlotCurve(24) Then AddCurveFP(xmatrix, Stats.Vector(24), ResampleConfInterval.Text & "% lower confidence interval for convergence of Monte-Carlo lower limit", 7, -1, False, True)
            If PlotCurve(25) Then AddCurveFP(xmatrix, Stats.Vector(25), "Statistical bias estimated from Monte-Carlo simulation", 0, -1, False, True)

            '''E. Plot the uncertainty budget
            If PlotUncBudget Then
                ' The loop pairs list item iPert − 1 with StdUnc column iPert + 1, after the total
                ' in column 1.
                AddCurveFP(xmatrix, StdUnc.Vector(1), "Total standard uncertainty", 0, -1, False, True)
                If flvPerturbedSParams.Items.Count > 0 Then
                    For iPert As Integer = 1 To flvPerturbedSParams.Items.Count
                        ' The legend name comes from the item's third column. An existing file
                        ' gives its name without extension; text such as C:\data\cal.s2p that is
                        ' not a file gives cal, taken between the last backslash and the first dot
                        ' when that dot lies after it; text such as Cable :: flex gives Cable with
                        ' its trailing space. Any exception leaves the raw text.
                        Dim CurveName As String = flvPerturbedSParams.Items(iPert - 1).SubItems(2).Text
                        Try
                            If My.Computer.FileSystem.FileExists(CurveName) Then
                                CurveName = System.IO.Path.GetFileNameWithoutExtension(CurveName)
                            ElseIf InStr(CurveName, "\") > 0 And InStr(CurveName, ".") > 0 And InStrRev(CurveName, "\") + 1 < InStr(CurveName, ".") Then
                                CurveName = Mid(CurveName, InStrRev(CurveName, "\") + 1, InStr(CurveName, ".") - InStrRev(CurveName, "\") - 1)
                            ElseIf InStr(CurveName, " ::") > 2 Then
                                CurveName = Strings.Left(CurveName, InStr(CurveName, " ::"))
                            End If
                        Catch ex As Exception
                        End Try
                        AddCurveFP(xmatrix, StdUnc.Vector(iPert + 1), CurveName, -1, -1, False, True)
                    Next
                End If
            End If

        ElseIf PlotTypeComboBox.SelectedIndex >= 0 And SParamSelectComboBox.SelectedIndex >= 0 Then
            '''J. Plot the selected parameter only
            Dim xmatrix As New RealMatrix(1, 1)
            ' This view plots only the nominal value of the selected parameter, with no
            ' statistics; the file is read just for its x column and row count.
            ReadS(xmatrix, flvMeasSParams.Items(0).SubItems(1))
            Dim ymatrix As New RealMatrix(xmatrix.NRows, 1)
            Dim zvector As New ComplexMatrix(xmatrix.NRows, 1)

            '''B. Read the vector
            ' The selected parameter as the uncertainty curve sets read it; U, h21, MSG and Gmax of an .s2p are derived.
            zvector = GetComplexVector(0, True, filex)

            '''C. Transform the vector
            Dim Units As String = "dB"
            ' Linear magnitude and In-phase component both take the magnitude; Decibels and any
            ' type not listed fall to the Case Else dB conversion, matching the default unit.
            Select Case PlotTypeComboBox.Items(PlotTypeComboBox.SelectedIndex).ToString
                Case "Linear magnitude", "Linear"
                    Units = "linear magnitude"
                    ymatrix.Vector(1) = Abs(zvector)
                Case "Phase"
                    Units = "degrees"
                    ymatrix.Vector(1) = Phase(zvector)
                Case "Real part"
                    Units = "real part"
                    ymatrix.Vector(1) = zvector.VectorRealPart(1)
                Case "Imaginary part"
                    Units = "imaginary part"
                    ymatrix.Vector(1) = zvector.VectorImagPart(1)
                Case "In-phase component"
                    Units = "in-phase component"
                    ymatrix.Vector(1) = Abs(zvector)
                Case "Quadrature component"
                    Units = "quadrature component"
                Case Else
                    ymatrix.Vector(1) = dB(zvector)
            End Select

            '''D. Plot the curve
            InitializeGraphFP(X_Axis_Label, SParamSelectComboBox.Items(SParamSelectComboBox.SelectedIndex).ToString & " (" & Units & ")", MeasurementName.Text, False, 0, 0)
            AddCurveFP(xmatrix, ymatrix.Vector(1), "Nominal solution", 0, 0, False, True)

        Else
            '''K. Plot all the vectors of the file
            myComplexNCols = 0
            Select Case filex
                Case ".complex"
                    Dim cmatrix As New RealMatrix(1, 1)
                    ReadS(cmatrix, flvMeasSParams.Items(0).SubItems(1))
                    ' A well-formed .complex file has 1 + 2k columns, so 7 columns give 3 vectors;
                    ' 6 columns give CInt(2.5) = 2, fail the check and leave 0, in which case only
                    ' columns 2 and 3 are plotted, without a label.
                    myComplexNCols = CInt((cmatrix.NCols - 1) / 2)
                    If 1 + 2 * myComplexNCols <> cmatrix.NCols Then myComplexNCols = 0
                    InitializeGraphFP(X_Axis_Label, "Amplitude (dB)", MeasurementName.Text, False, 0, 0)
                    Dim cvector As New ComplexMatrix(cmatrix.NRows, 1)
                    If myComplexNCols > 0 Then
                        For iVec As Integer = 1 To myComplexNCols
                            ' Vector i is rebuilt as column 2i + j·column 2i + 1 and shown in dB,
                            ' named by number or by the MDIF template as in the Smith view.
                            cvector = CType(cmatrix.Vector(2 * iVec), ComplexMatrix) + toComplex(0, 1) * cmatrix.Vector(2 * iVec + 1)
                            If IsNothing(myMDIFtemplate) Then
                                AddCurveFP(cmatrix.Vector(1), dB(cvector), "Vector " & iVec.ToString, -1, -1, False, True)
                            Else
                                Dim VectorName As String = myMDIFtemplate.BlockMatrix(MDIF_BolckNumber).getMatrixNames(iVec)
                                AddCurveFP(cmatrix.Vector(1), dB(cvector), VectorName, -1, -1, False, True)
                            End If
                        Next
                    Else
                        cvector = CType(cmatrix.Vector(2), ComplexMatrix) + toComplex(0, 1) * cmatrix.Vector(3)
                        AddCurveFP(cmatrix.Vector(1), dB(cvector), "", -1, -1, False, True)
                    End If

                Case ".waveform"
                    Dim wmatrix As New RealMatrix(1, 1)
                    ReadS(wmatrix, flvMeasSParams.Items(0).SubItems(1))
                    InitializeGraphFP(X_Axis_Label, "Temporal waveform", MeasurementName.Text, False, 0, 0)
                    Dim wvector As New ComplexMatrix(wmatrix.NRows, 1)
                    ' Waveform, voltage and current files are plotted from column 2 alone as real
                    ' values, without a dB conversion.
                    wvector = CType(wmatrix.Vector(2), ComplexMatrix)
                    AddCurveFP(wmatrix.Vector(1), CType(wvector, RealMatrix), "Waveform", 0, -1, False, True)

                Case ".power"
                    Dim pmatrix As New RealMatrix(1, 1)
                    ReadS(pmatrix, flvMeasSParams.Items(0).SubItems(1))
                    InitializeGraphFP(X_Axis_Label, "Power (dBm)", MeasurementName.Text, False, 0, 0)
                    Dim pvector As New ComplexMatrix(pmatrix.NRows, 1)
                    pvector = CType(pmatrix.Vector(2), ComplexMatrix) + toComplex(0, 1) * pmatrix.Vector(3)
                    ' Power is shown as half of dB of the complex value, the same halving used for
                    ' power-type quantities in the histogram.
                    AddCurveFP(pmatrix.Vector(1), dB(pvector) / 2, "Power", 0, -1, False, True)

                Case ".voltage"
                    Dim vmatrix As New RealMatrix(1, 1)
                    ReadS(vmatrix, flvMeasSParams.Items(0).SubItems(1))
                    InitializeGraphFP(X_Axis_Label, "Voltage (V)", MeasurementName.Text, False, 0, 0)
                    Dim vvector As New ComplexMatrix(vmatrix.NRows, 1)
                    vvector = CType(vmatrix.Vector(2), ComplexMatrix)
                    AddCurveFP(vmatrix.Vector(1), CType(vvector, RealMatrix), "Voltage", 0, -1, False, True)

                Case ".current"
                    Dim imatrix As New RealMatrix(1, 1)
                    ReadS(imatrix, flvMeasSParams.Items(0).SubItems(1))
                    InitializeGraphFP(X_Axis_Label, "Current (A)", MeasurementName.Text, False, 0, 0)
                    Dim ivector As New ComplexMatrix(imatrix.NRows, 1)
                    ivector = CType(imatrix.Vector(2), ComplexMatrix)
                    AddCurveFP(imatrix.Vector(1), CType(ivector, RealMatrix), "Current", 0, -1, False, True)

                Case ".variables"
                    Dim varmatrix As New RealMatrix(1, 1)
                    ReadS(varmatrix, flvMeasSParams.Items(0).SubItems(1))
                    InitializeGraphFP(X_Axis_Label, "Variables (dB)", MeasurementName.Text, False, 0, 0)
                    Dim varvector As New ComplexMatrix(varmatrix.NRows, 1)
                    varvector = CType(varmatrix.Vector(2), ComplexMatrix) + toComplex(0, 1) * varmatrix.Vector(3)
                    AddCurveFP(varmatrix.Vector(1), dB(varvector), "Variables", 0, -1, False, True)

                Case ".s1p"
                    Dim smatrix As New RealMatrix(1, 1)
                    ReadS(smatrix, flvMeasSParams.Items(0).SubItems(1))
                    InitializeGraphFP(X_Axis_Label, "Scattering parameter (dB)", MeasurementName.Text, False, 0, 0)
                    Dim svector As New ComplexMatrix(smatrix.NRows, 1)
                    svector = CType(smatrix.Vector(2), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(3)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S11", 0, -1, False, True)

                ' Two-port formats follow the Touchstone 2-port order, so column 4 is S21 and
                ' column 6 is S12.
                Case ".s2p", ".raw", ".nrm", ".switch"
                    Dim smatrix As New RealMatrix(1, 1)
                    ReadS(smatrix, flvMeasSParams.Items(0).SubItems(1))
                    InitializeGraphFP(X_Axis_Label, "Scattering parameter (dB)", MeasurementName.Text, False, 0, 0)
                    Dim svector As New ComplexMatrix(smatrix.NRows, 1)
                    svector = CType(smatrix.Vector(2), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(3)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S11", 0, -1, False, True)
                    svector = CType(smatrix.Vector(4), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(5)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S21", 1, -1, False, True)
                    svector = CType(smatrix.Vector(6), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(7)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S12", 2, -1, False, True)
                    svector = CType(smatrix.Vector(8), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(9)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S22", 3, -1, False, True)

                ' A .s4p is stored row by row, Sr c starting at column 2·((r − 1)·4 + c), and only
                ' the ten parameters on or above the diagonal are drawn: S22 starts at 12, S33 at
                ' 22 and S44 at 32.
                Case ".s4p"
                    Dim smatrix As New RealMatrix(1, 1)
                    ReadS(smatrix, flvMeasSParams.Items(0).SubItems(1))
                    InitializeGraphFP(X_Axis_Label, "Scattering parameter (dB)", MeasurementName.Text, False, 0, 0)
                    Dim svector As New ComplexMatrix(smatrix.NRows, 1)
                    svector = CType(smatrix.Vector(2), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(3)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S11", 0, -1, False, True)
                    svector = CType(smatrix.Vector(4), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(5)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S12", 1, -1, False, True)
                    svector = CType(smatrix.Vector(6), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(7)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S13", 2, -1, False, True)
                    svector = CType(smatrix.Vector(8), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(9)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S14", 3, -1, False, True)
                    svector = CType(smatrix.Vector(12), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(13)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S22", 4, -1, False, True)
                    svector = CType(smatrix.Vector(14), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(15)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S23", 5, -1, False, True)
                    svector = CType(smatrix.Vector(16), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(17)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S24", 6, -1, False, True)
                    svector = CType(smatrix.Vector(22), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(23)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S33", 7, -1, False, True)
                    svector = CType(smatrix.Vector(24), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(25)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S34", 8, -1, False, True)
                    svector = CType(smatrix.Vector(32), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(33)
                    AddCurveFP(smatrix.Vector(1), dB(svector), "S44", 9, -1, False, True)

                Case Else
                    If Len(filex) > 3 Then
                        If Strings.Left(filex, 2) = ".s" And Strings.Right(filex, 1) = "p" And IsNumeric(Mid(filex, 3, Len(filex) - 3)) Then
                            ' Other .sNp files draw all N² parameters in the same row-by-row
                            ' layout; for N = 3, S31 starts at column 2·(6 + 1) = 14.
                            Dim nports As Integer = Val(Mid(filex, 3, Len(filex) - 3))
                            Dim smatrix As New RealMatrix(1, 1)
                            ReadS(smatrix, flvMeasSParams.Items(0).SubItems(1))
                            InitializeGraphFP(X_Axis_Label, "Scattering parameter (dB)", MeasurementName.Text, False, 0, 0)
                            Dim svector As New ComplexMatrix(smatrix.NRows, 1)
                            For iRow As Integer = 1 To nports
                                For iCol As Integer = 1 To nports
                                    Dim SCol As Integer = 2 * ((iRow - 1) * nports + iCol)
                                    svector = CType(smatrix.Vector(SCol), ComplexMatrix) + toComplex(0, 1) * smatrix.Vector(SCol + 1)
                                    AddCurveFP(smatrix.Vector(1), dB(svector), "S" & iRow.ToString & iCol.ToString, -1, -1, False, True)
                                Next
                            Next
                        End If
                        If Strings.Left(filex, 2) = ".w" And Strings.Right(filex, 1) = "p" And IsNumeric(Mid(filex, 3, Len(filex) - 3)) Then
                            Dim nports As Integer = Val(Mid(filex, 3, Len(filex) - 3))
                            Dim wmatrix As New RealMatrix(1, 1)
                            ReadS(wmatrix, flvMeasSParams.Items(0).SubItems(1))
                            ' The number of wave blocks is the column count divided by 4N, rounded
                            ' by CInt; a two-port file with 17 columns (x plus two blocks of 8)
                            ' gives CInt(2.125) = 2.
                            Dim NWaves As Integer = CInt(wmatrix.NCols / (nports * 4))
                            InitializeGraphFP(X_Axis_Label, "Wave parameter (dB)", MeasurementName.Text, False, 0, 0)
                            Dim wvector As New ComplexMatrix(wmatrix.NRows, 1)
                            For iWave As Integer = 1 To NWaves
                                For iPort As Integer = 1 To nports
                                    ' WCol follows the layout used in the Smith view: a at 4·(port
                                    ' − 1) + 2 and b two columns later, inside block iWave of
                                    ' 4·nports columns.
                                    Dim WCol As Integer = 4 * (iPort - 1) + 2 + 4 * nports * (iWave - 1)
                                    wvector = CType(wmatrix.Vector(WCol), ComplexMatrix) + toComplex(0, 1) * wmatrix.Vector(WCol + 1)
                                    AddCurveFP(wmatrix.Vector(1), dB(wvector), "a" & iPort.ToString & "_" & iWave.ToString, -1, -1, False, True)
                                    WCol = 4 * (iPort - 1) + 4 + 4 * nports * (iWave - 1)
                                    wvector = CType(wmatrix.Vector(WCol), ComplexMatrix) + toComplex(0, 1) * wmatrix.Vector(WCol + 1)
                                    ' NColors, a form field, is decremented before each b curve,
                                    ' and that call passes True where the a call passes False.
                                    NColors = NColors - 1
                                    AddCurveFP(wmatrix.Vector(1), dB(wvector), "b" & iPort.ToString & "_" & iWave.ToString, -1, -1, True, True)
                                Next
                            Next
                        End If
                    End If
            End Select
        End If

        '''L. Warn about small input values
        If (SelectCurvesComboBox.SelectedIndex = 3 Or SelectCurvesComboBox.SelectedIndex = 4 Or SelectCurvesComboBox.SelectedIndex = 6 Or _
            SelectCurvesComboBox.SelectedIndex = 7 Or SelectCurvesComboBox.SelectedIndex = 9) And SmallValues Then
            ' SmallValues can only have been raised during this call, since it is cleared at the
            ' top; the message appears only for curve choices 3, 4, 6, 7 and 9.
            MsgBox("Plotted uncertainties may be large due to small input values", MsgBoxStyle.Information, "Corrected Measurement")
        End If

    End Sub 'UpdatePlot
#End Region

End Class
