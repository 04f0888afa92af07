' Combines several transistor-calibration solutions, each in its own folder, into one mean
' solution with uncertainty estimates. The user adds folders to a text list. Calculate then reads
' each folder's Solution.txt, Jsigma.txt and JsigmaBD.txt, averages the solutions and pools the
' within-solution sensitivity matrices. It also builds a between-solution matrix from the
' deviations about the mean, then plots everything and writes it to a Combined subfolder of the
' first listed folder. Each solution is one column holding 12 values per frequency, which
' GetValues, GetVariance and the uncertainty helpers slice by a 1-based index within each block of
' 12, sized by the NFreq and Freq fields that Calculate loads before calling them.
Imports System.Windows.Forms.DialogResult
Imports Complex_Number_Class
Public Class CombineSolution

    ''' <summary>
    ''' Number of frequency points, taken from the row count of Freq; every helper uses it to size
    ''' its results and to walk the 12-row blocks.
    ''' </summary>
    Dim NFreq As Int32
    ''' <summary>
    ''' Frequency column read from the first listed folder; it is the x axis of every plot, the
    ''' first column of the extracts, and is handed to Form1 at the end.
    ''' </summary>
    Dim Freq As New RealMatrix
    Private Sub AddToList_Click(sender As Object, e As EventArgs) Handles AddToList.Click
        If FolderBrowserDialog1.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            ' A folder is accepted only when it holds all three files Calculate reads from it.
            If My.Computer.FileSystem.FileExists(FolderBrowserDialog1.SelectedPath + "\Solution.txt") And My.Computer.FileSystem.FileExists(FolderBrowserDialog1.SelectedPath + "\Jsigma.txt") And My.Computer.FileSystem.FileExists(FolderBrowserDialog1.SelectedPath + "\JsigmaBD.txt") Then
                SupplementarySolutions.Text = SupplementarySolutions.Text + FolderBrowserDialog1.SelectedPath + vbCrLf
                ' Each path is followed by a line break, so the text keeps a trailing empty line
                ' and Lines.Count is one more than the folder count; two folders give three lines,
                ' which enables Calculate.
                Calculate.Enabled = SupplementarySolutions.Lines.Count > 2
            Else
                MsgBox("The folder must contain an entire solution to the problem, including the solution and JSigma matrices!", vbOKOnly + MsgBoxStyle.Information, "CalibrateDUT Plus")
            End If
        End If
    End Sub

    Private Sub Calculate_Click(sender As Object, e As EventArgs) Handles Calculate.Click
        ' Subtracting one drops the empty line left after the last line break, so this counts the
        ' listed folders.
        Dim NumberToAverage As Int32 = SupplementarySolutions.Lines.Count - 1
        If NumberToAverage < 2 Then
            MsgBox("Must have at least two solutions to combine!", vbOKOnly + MsgBoxStyle.Exclamation, "Combine Solutions")
            Exit Sub
        End If
        ' Make sure we have files to work with.
        For i As Int32 = 0 To NumberToAverage - 1
            ' Every listed folder must still hold all three files; the first folder missing any of
            ' them stops the run before anything is read or plotted.
            If Not (My.Computer.FileSystem.FileExists(SupplementarySolutions.Lines(i) + "\Solution.txt") And My.Computer.FileSystem.FileExists(SupplementarySolutions.Lines(i) + "\Jsigma.txt") And My.Computer.FileSystem.FileExists(SupplementarySolutions.Lines(i) + "\JsigmaBD.txt")) Then
                MsgBox("No solution at " + SupplementarySolutions.Lines(i), vbOKOnly + MsgBoxStyle.Exclamation, "Combine Solutions")
                Exit Sub
            End If
        Next
        ToolStripStatusLabel1.Text = "Reading in and averaging the solutions."
        ' The form is disabled while the long computation runs, and DoEvents lets the status text
        ' repaint before the work starts.
        Me.Enabled = False
        My.Application.DoEvents()
        Dim TransmissionUnc As New Plot("Frequency (GHz)", "Standard Deviation of Transmission Coefficients", "Combine Solutions")
        Dim ReflectionUnc As New Plot("Frequency (GHz)", "Standard Deviation of Reflection Coefficients", "Combine Solutions")
        Dim UUnc As New Plot("Frequency (GHz)", "Standard Deviation of U", "Combine Solutions")
        Dim magh21Unc As New Plot("Frequency (GHz)", "Standard Deviation of |h21|", "Combine Solutions")
        Dim MSGUnc As New Plot("Frequency (GHz)", "Standard Deviation of MSG", "Combine Solutions")
        Dim GmaxUnc As New Plot("Frequency (GHz)", "Standard Deviation of Gmax", "Combine Solutions")

        Dim S21dB As New Plot("Frequency (GHz)", "Transmission Coefficient S21 (dB)", "Combine Solutions")
        Dim S12dB As New Plot("Frequency (GHz)", "Transmission Coefficient S12 (dB)", "Combine Solutions")
        Dim S11dB As New Plot("Frequency (GHz)", "Reflection Coefficients S11 (dB)", "Combine Solutions")
        Dim S22dB As New Plot("Frequency (GHz)", "Reflection Coefficients S22 (dB)", "Combine Solutions")

        Dim UdB As New Plot("Frequency (GHz)", "Standard Deviation of U (dB)", "Combine Solutions")
        Dim magh21dB As New Plot("Frequency (GHz)", "Standard Deviation of |h21| (dB)", "Combine Solutions")
        Dim MSGdB As New Plot("Frequency (GHz)", "Standard Deviation of MSG (dB)", "Combine Solutions")
        Dim GmaxdB As New Plot("Frequency (GHz)", "Standard Deviation of Gmax (dB)", "Combine Solutions")


        ' Only the first folder's Freq.txt is read, and all solutions are indexed with this one
        ' NFreq, so they must share its frequency grid.
        Read(Freq, SupplementarySolutions.Lines(0) + "\Freq.txt")
        NFreq = Freq.NRows
        ' Accumulates the sum of solutions; row 12*(i-1)+k holds quantity k at frequency i.
        Dim Solutions As New RealMatrix(12 * NFreq, 1)

        Dim JSigma As New RealMatrix(1, 1)
        Dim JSigmaBD As New RealMatrix(1, 1)
        ' Sized here but reshaped to the first folder's matrix dimensions in the within loop.
        Dim JSigmaAvg As New RealMatrix(NFreq * 12, 1)
        Dim JSigmaBDAvg As New RealMatrix(NFreq * 12, 1)

        For j As Int32 = 0 To NumberToAverage - 1
            Dim Additional As New RealMatrix(1, 1)
            Read(Additional, SupplementarySolutions.Lines(j) + "\Solution.txt")
            ' With DoNotAverage checked only solution 0 is kept and the later division is skipped,
            ' so the Mean solution curves show solution 0 while every solution is still plotted.
            If Not DoNotAverage.Checked Or j = 0 Then Solutions += Additional
            ' Indices 1-2 are the real and imaginary parts of S11, 3-4 S12, 5-6 S21 and 7-8 S22;
            ' each pair is rebuilt as re + j*im before taking dB.
            S11dB.AddCurve(Freq, dB(toComplex(1, 0) * GetValues(Additional, 1) + toComplex(0, 1) * GetValues(Additional, 2)), "Solution " + j.ToString, , , , True)
            S12dB.AddCurve(Freq, dB(toComplex(1, 0) * GetValues(Additional, 3) + toComplex(0, 1) * GetValues(Additional, 4)), "Solution " + j.ToString, , , , True)
            S21dB.AddCurve(Freq, dB(toComplex(1, 0) * GetValues(Additional, 5) + toComplex(0, 1) * GetValues(Additional, 6)), "Solution " + j.ToString, , , , True)
            S22dB.AddCurve(Freq, dB(toComplex(1, 0) * GetValues(Additional, 7) + toComplex(0, 1) * GetValues(Additional, 8)), "Solution " + j.ToString, , , , True)

            ' Indices 9 to 12 are U, |h21|, MSG and Gmax, plotted straight through dB, without the
            ' halving PlotGains applies to U, MSG and Gmax.
            UdB.AddCurve(Freq, dB(GetValues(Additional, 9)), "Solution " + j.ToString, , , , True)
            magh21dB.AddCurve(Freq, dB(GetValues(Additional, 10)), "Solution " + j.ToString, , , , True)
            MSGdB.AddCurve(Freq, dB(GetValues(Additional, 11)), "Solution " + j.ToString, , , , True)
            GmaxdB.AddCurve(Freq, dB(GetValues(Additional, 12)), "Solution " + j.ToString, , , , True)

        Next
        ' Example: with three folders the sum is divided by 3, giving the plain mean.
        If Not DoNotAverage.Checked Then Solutions /= NumberToAverage
        S11dB.AddCurve(Freq, dB(toComplex(1, 0) * GetValues(Solutions, 1) + toComplex(0, 1) * GetValues(Solutions, 2)), "Mean solution", , , , True)
        S12dB.AddCurve(Freq, dB(toComplex(1, 0) * GetValues(Solutions, 3) + toComplex(0, 1) * GetValues(Solutions, 4)), "Mean solution", , , , True)
        S21dB.AddCurve(Freq, dB(toComplex(1, 0) * GetValues(Solutions, 5) + toComplex(0, 1) * GetValues(Solutions, 6)), "Mean solution", , , , True)
        S22dB.AddCurve(Freq, dB(toComplex(1, 0) * GetValues(Solutions, 7) + toComplex(0, 1) * GetValues(Solutions, 8)), "Mean solution", , , , True)

        UdB.AddCurve(Freq, dB(GetValues(Solutions, 9)), "Mean solution", , , , True)
        magh21dB.AddCurve(Freq, dB(GetValues(Solutions, 10)), "Mean solution", , , , True)
        MSGdB.AddCurve(Freq, dB(GetValues(Solutions, 11)), "Mean solution", , , , True)
        GmaxdB.AddCurve(Freq, dB(GetValues(Solutions, 12)), "Mean solution", , , , True)


        For j As Int32 = 0 To NumberToAverage - 1
            ToolStripStatusLabel1.Text = "Processing the within covariance matrix for solution " + j.ToString
            My.Application.DoEvents()
            Read(JSigma, SupplementarySolutions.Lines(j) + "\Jsigma.txt")
            Read(JSigmaBD, SupplementarySolutions.Lines(j) + "\JsigmaBD.txt")
            ' The first folder's matrices are copied into the running ones and later ones are
            ' appended as extra columns. Each row's sum of squares in GetVariance is then the sum
            ' of the solutions' variances.
            If j = 0 Then
                JSigmaAvg.ReDimension(JSigma.NRows, JSigma.NCols)
                JSigmaAvg.Fill(JSigma)
                JSigmaBDAvg.ReDimension(JSigmaBD.NRows, JSigmaBD.NCols)
                JSigmaBDAvg.Fill(JSigmaBD)
            Else
                If Not DoNotAverage.Checked Then
                    JSigmaAvg = Augment(JSigmaAvg, JSigma)
                    JSigmaBDAvg = Augment(JSigmaBDAvg, JSigmaBD)
                End If
            End If
            ' These curves use the running matrices, so the one labelled solution j covers the
            ' columns of solutions 0 through j together. With DoNotAverage checked, every one
            ' shows solution 0.
            TransmissionUnc.AddCurve(Freq, GetTransmissionUnc(JSigmaAvg, JSigmaBDAvg), "Solution " + j.ToString + " within", , , , True)
            ReflectionUnc.AddCurve(Freq, GetReflectionUnc(JSigmaAvg, JSigmaBDAvg), "Solution " + j.ToString + " within", , , , True)
            UUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 9), "Solution " + j.ToString + " within", , , , True)
            magh21Unc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 10), "Solution " + j.ToString + " within", , , , True)
            MSGUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 11), "Solution " + j.ToString + " within", , , , True)
            GmaxUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 12), "Solution " + j.ToString + " within", , , , True)
        Next
        If Not DoNotAverage.Checked Then
            ' Dividing the columns by sqrt(N(N-1)) divides each summed variance by N(N-1); for
            ' example, N = 3 gives a divisor of sqrt(6), so variances totalling 0.06 become 0.01.
            JSigmaAvg /= Math.Sqrt((NumberToAverage - 1) * NumberToAverage)
            JSigmaBDAvg /= Math.Sqrt((NumberToAverage - 1) * NumberToAverage)
        End If
        ToolStripStatusLabel1.Text = "Account for the between errors in the mean solution."
        My.Application.DoEvents()

        ' Each column is one solution minus the result held in Solutions; with DoNotAverage
        ' checked that result is solution 0, so its own column is zero.
        For j As Int32 = 0 To NumberToAverage - 1
            ' Read each solution and subtract out the average solution.
            Dim Additional As New RealMatrix(1, 1)
            Read(Additional, SupplementarySolutions.Lines(j) + "\Solution.txt")
            If j = 0 Then
                JSigma = Additional - Solutions
            Else
                JSigma = Augment(JSigma, Additional - Solutions)
            End If
        Next
        ' Dividing by sqrt(N-1) makes each row's sum of squares the sample variance across
        ' solutions. Example: values 1, 2, 3 with mean 2 give squared deviations 1, 0, 1 summing
        ' to 2, and 2/(3-1) = 1.
        JSigma /= Math.Sqrt(NumberToAverage - 1)

        ' A single zero column is passed as the BD matrix so only the between spread enters; it
        ' needs 12*NFreq rows because GetVariance indexes it by row.
        TransmissionUnc.AddCurve(Freq, GetTransmissionUnc(JSigma, New RealMatrix(12 * NFreq, 1)), "Reproducability (between)", , , , True)
        ReflectionUnc.AddCurve(Freq, GetReflectionUnc(JSigma, New RealMatrix(12 * NFreq, 1)), "Reproducability (between)", , , , True)
        UUnc.AddCurve(Freq, GetGainUnc(JSigma, New RealMatrix(12 * NFreq, 1), 9), "Reproducability (between)", , , , True)
        magh21Unc.AddCurve(Freq, GetGainUnc(JSigma, New RealMatrix(12 * NFreq, 1), 10), "Reproducability (between)", , , , True)
        MSGUnc.AddCurve(Freq, GetGainUnc(JSigma, New RealMatrix(12 * NFreq, 1), 11), "Reproducability (between)", , , , True)
        GmaxUnc.AddCurve(Freq, GetGainUnc(JSigma, New RealMatrix(12 * NFreq, 1), 12), "Reproducability (between)", , , , True)


        TransmissionUnc.AddCurve(Freq, GetTransmissionUnc(JSigmaAvg, JSigmaBDAvg), "Repeatability of mean (within)", , , , True)
        ReflectionUnc.AddCurve(Freq, GetReflectionUnc(JSigmaAvg, JSigmaBDAvg), "Repeatability of mean (within)", , , , True)
        UUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 9), "Repeatability of mean (within)", , , , True)
        magh21Unc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 10), "Repeatability of mean (within)", , , , True)
        MSGUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 11), "Repeatability of mean (within)", , , , True)
        GmaxUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 12), "Repeatability of mean (within)", , , , True)
        ToolStripStatusLabel1.Text = "Write out coviance matrices and plot results."
        My.Application.DoEvents()


        ' All outputs go under the first listed folder, whose Combined subfolder is created when
        ' absent.
        If Not My.Computer.FileSystem.DirectoryExists(SupplementarySolutions.Lines(0) + "\Combined") Then My.Computer.FileSystem.CreateDirectory(SupplementarySolutions.Lines(0) + "\Combined")
        ' The within and between matrices are written here, before the merge that follows
        ' overwrites JSigmaAvg.
        Write(JSigmaAvg, SupplementarySolutions.Lines(0) + "\Combined\JSigmaWithin.txt")
        Write(JSigmaBDAvg, SupplementarySolutions.Lines(0) + "\Combined\JSigmabdWithin.txt")
        Write(JSigma, SupplementarySolutions.Lines(0) + "\Combined\JSigmaBetween.txt")
        ' Appending the between columns makes each row's sum of squares the within plus the
        ' between variance, the total plotted next and written as JSigmaAvg.
        JSigmaAvg = Augment(JSigmaAvg, JSigma)
        TransmissionUnc.AddCurve(Freq, GetTransmissionUnc(JSigmaAvg, JSigmaBDAvg), "Total std. uncertainty of mean", , , , True)
        ReflectionUnc.AddCurve(Freq, GetReflectionUnc(JSigmaAvg, JSigmaBDAvg), "Total std. uncertainty of mean", , , , True)
        UUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 9), "Total std. uncertainty of mean", , , , True)
        magh21Unc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 10), "Total std. uncertainty of mean", , , , True)
        MSGUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 11), "Total std. uncertainty of mean", , , , True)
        GmaxUnc.AddCurve(Freq, GetGainUnc(JSigmaAvg, JSigmaBDAvg, 12), "Total std. uncertainty of mean", , , , True)


        S11dB.Show()
        S21dB.Show()
        S12dB.Show()
        S22dB.Show()

        UdB.Show()
        magh21dB.Show()
        MSGdB.Show()
        GmaxdB.Show()
        S11dB.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\S11dif.png")
        S21dB.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\S21dif.png")
        S12dB.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\S12dif.png")
        S22dB.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\S22dif.png")

        UdB.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\Udif.png")
        magh21dB.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\magh21dif.png")
        MSGdB.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\MSGdif.png")
        GmaxdB.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\Gmaxdif.png")

        TransmissionUnc.Show()
        ReflectionUnc.Show()
        UUnc.Show()
        magh21Unc.Show()
        MSGUnc.Show()
        GmaxUnc.Show()
        TransmissionUnc.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\TransStdUnc.png")
        ReflectionUnc.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\ReflsStdUnc.png")
        UUnc.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\UStdUnc.png")
        magh21Unc.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\magh21StdUnc.png")
        MSGUnc.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\MSGStdUnc.png")
        GmaxUnc.SaveToFile(SupplementarySolutions.Lines(0) + "\Combined\GmaxStdUnc.png")
        ' Solution.txt must exist in Combined before PlotS and PlotGains below, which read it back
        ' from there.
        Write(Solutions, SupplementarySolutions.Lines(0) + "\Combined\Solution.txt")
        Write(JSigmaAvg, SupplementarySolutions.Lines(0) + "\Combined\JSigmaAvg.txt")
        Write(JSigmaBDAvg, SupplementarySolutions.Lines(0) + "\Combined\JSigmaBDAvg.txt")
        ' The uncertainty plots of Form1 read the binary forms, with the "Avg" qualifier.
        WriteBinary(JSigmaAvg, SupplementarySolutions.Lines(0) + "\Combined\JsigmaAvg.bin")
        WriteBinary(JSigmaBDAvg, SupplementarySolutions.Lines(0) + "\Combined\JsigmaBDAvg.bin")
        ' Form1's plots run over Form1's frequencies, which must be the combined solutions' ones.
        Form1.NFreq = NFreq
        Form1.Freq = Freq
        ' With ShowGraph True, PlotS and PlotGains show and save their plots but skip writing
        ' S.s2p and Gains.txt.
        PlotS(1, True, SupplementarySolutions.Lines(0) + "\Combined")
        Form1.PlotSij(1, "S11", True, SupplementarySolutions.Lines(0) + "\Combined", "Avg")
        Form1.PlotSij(3, "S12", True, SupplementarySolutions.Lines(0) + "\Combined", "Avg")
        Form1.PlotSij(5, "S21", True, SupplementarySolutions.Lines(0) + "\Combined", "Avg")
        Form1.PlotSij(7, "S22", True, SupplementarySolutions.Lines(0) + "\Combined", "Avg")
        PlotGains(True, SupplementarySolutions.Lines(0) + "\Combined")
        Form1.PlotGain(9, "U", "Mason's Unilateral Gain U", True, SupplementarySolutions.Lines(0) + "\Combined", "Avg")
        Form1.PlotGain(10, "magh21", "Magnitude of h21", True, SupplementarySolutions.Lines(0) + "\Combined", "Avg")
        Form1.PlotGain(11, "MSG", "Maximum stable gain MSG", True, SupplementarySolutions.Lines(0) + "\Combined", "Avg")
        Form1.PlotGain(12, "Gmax", "Maximum available gain Gmax", True, SupplementarySolutions.Lines(0) + "\Combined", "Avg")

        ToolStripStatusLabel1.Text = "Done."
        Me.Enabled = True
        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clears the folder list and turns Calculate off until two folders are added again.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SupplementarySolutions.Text = ""
        Calculate.Enabled = False
    End Sub

    Private Sub CombineSolution_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The close is cancelled and the form only hidden, so its list survives for the next
        ' showing, and control returns to Form1.
        e.Cancel = True
        Me.Hide()
        Form1.Enabled = True
        Form1.Focus()
    End Sub

    Private Sub CombineSolution_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts each load with an empty folder list, so the line count check in AddToList begins
        ' from nothing.
        SupplementarySolutions.Text = ""
    End Sub

    ''' <summary>
    ''' Reads Solution.txt from WorkingDir, defaulting to a Temp folder under the user's application
    ''' data, and builds columns of frequency, U, |h21|, MSG and Gmax. The text file is written only
    ''' when the graph is not shown, while Gains.png is saved either way.
    ''' </summary>
    Sub PlotGains(ShowGraph As Boolean, Optional ByVal WorkingDir As String = "")
        If WorkingDir = "" Then WorkingDir = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\Temp"
        Dim Sol As New RealMatrix(1, 1)
        Dim Extract As New RealMatrix(NFreq, 1)
        Dim ExtractC(1) As String
        ExtractC(0) = "!PELSALIO CalibrateDUT Plus"

        Read(Sol, WorkingDir + "\Solution.txt")
        Extract = Augment(Freq, GetValues(Sol, 9))
        Extract = Augment(Extract, GetValues(Sol, 10))
        Extract = Augment(Extract, GetValues(Sol, 11))
        Extract = Augment(Extract, GetValues(Sol, 12))
        ExtractC(1) = "!Frequency (GHz), Mason's Unilateral Gain U (linear), Magnitude of h21 (linear),Maximum stable gain MSG (linear), Maximum available gain Gmax (linear)"
        If Not ShowGraph Then Write(Extract, WorkingDir + "\Gains.txt", ExtractC)

        Dim ParameterPlot As New Plot("Frequency (GHz)", "Gain (dB)", "")
        ' U, MSG and Gmax are plotted at half their dB value and |h21| at its full value, so the
        ' two groups use different dB scalings of their linear values.
        ParameterPlot.AddCurve(Freq, 0.5 * dB(Extract.Vector(2)), "U", , , , True)
        ParameterPlot.AddCurve(Freq, dB(Extract.Vector(3)), "magh21", , , , True)
        ParameterPlot.AddCurve(Freq, 0.5 * dB(Extract.Vector(4)), "MSG", , , , True)
        ParameterPlot.AddCurve(Freq, 0.5 * dB(Extract.Vector(5)), "Gmax", , , , True)
        If ShowGraph Then ParameterPlot.Show()
        ParameterPlot.SaveToFile(WorkingDir + "\Gains.png")
    End Sub

    ''' <summary>
    ''' Builds a table of frequency and S-parameter parts in the order S11, S21, S12, S22, taken
    ''' from solution indices 1-2, 5-6, 3-4 and 7-8. S.s2p is written only when the graph is not
    ''' shown, while both PNG files are always saved.
    ''' </summary>
    Sub PlotS(Index As Int32, ShowGraph As Boolean, Optional ByVal WorkingDir As String = "")
        If WorkingDir = "" Then WorkingDir = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\Temp"
        Dim Sol As New RealMatrix(1, 1)
        Dim Extract As New RealMatrix(NFreq, 1)
        Dim ExtractC(1) As String
        ExtractC(0) = "!PELSALIO CalibrateDUT Plus"

        Read(Sol, WorkingDir + "\Solution.txt")
        Extract = Augment(Freq, GetValues(Sol, 1))
        Extract = Augment(Extract, GetValues(Sol, 2))
        Extract = Augment(Extract, GetValues(Sol, 5))
        Extract = Augment(Extract, GetValues(Sol, 6))
        Extract = Augment(Extract, GetValues(Sol, 3))
        Extract = Augment(Extract, GetValues(Sol, 4))
        Extract = Augment(Extract, GetValues(Sol, 7))
        Extract = Augment(Extract, GetValues(Sol, 8))
        ExtractC(1) = "!Frequency (GHz), Re(S11), Im(S11), Re(S21), Im(S21), Re(S12), Im(S12), Re(S22), Im(S22)"
        If Not ShowGraph Then Write(Extract, WorkingDir + "\S.s2p", ExtractC)

        Dim ParameterPlot As New Plot("Frequency (GHz)", "Magnitude of transmission or reflection coefficient (dB)", "")
        Dim ExtractS As New ComplexMatrix(NFreq, 1)
        ' Column 2 plus j times column 3 rebuilds S11; the later pairs (4,5), (6,7) and (8,9)
        ' rebuild S21, S12 and S22 in the table's order.
        ExtractS = toComplex(0, 1) * Extract.Vector(3)
        ExtractS = Extract.Vector(2) + ExtractS
        ParameterPlot.AddCurve(Freq, dB(ExtractS), "S11", , , , True)
        ExtractS = toComplex(0, 1) * Extract.Vector(5)
        ExtractS = Extract.Vector(4) + ExtractS
        ParameterPlot.AddCurve(Freq, dB(ExtractS), "S21", , , , True)
        ExtractS = toComplex(0, 1) * Extract.Vector(7)
        ExtractS = Extract.Vector(6) + ExtractS
        ParameterPlot.AddCurve(Freq, dB(ExtractS), "S12", , , , True)
        ExtractS = toComplex(0, 1) * Extract.Vector(9)
        ExtractS = Extract.Vector(8) + ExtractS
        ParameterPlot.AddCurve(Freq, dB(ExtractS), "S22", , , , True)
        If ShowGraph Then ParameterPlot.Show()
        ParameterPlot.SaveToFile(WorkingDir + "\SParamsdB.png")

        Dim PhasePlot As New Plot("Frequency (GHz)", "Phase of transmission or reflection coefficient (degrees)", "")
        ExtractS = toComplex(0, 1) * Extract.Vector(3)
        ExtractS = Extract.Vector(2) + ExtractS
        PhasePlot.AddCurve(Freq, Phase(ExtractS), "S11", , , , True)
        ExtractS = toComplex(0, 1) * Extract.Vector(5)
        ExtractS = Extract.Vector(4) + ExtractS
        PhasePlot.AddCurve(Freq, Phase(ExtractS), "S21", , , , True)
        ExtractS = toComplex(0, 1) * Extract.Vector(7)
        ExtractS = Extract.Vector(6) + ExtractS
        PhasePlot.AddCurve(Freq, Phase(ExtractS), "S12", , , , True)
        ExtractS = toComplex(0, 1) * Extract.Vector(9)
        ExtractS = Extract.Vector(8) + ExtractS
        PhasePlot.AddCurve(Freq, Phase(ExtractS), "S22", , , , True)
        If ShowGraph Then PhasePlot.Show()
        PhasePlot.SaveToFile(WorkingDir + "\SParamsPhase.png")
    End Sub

    ''' <summary>
    ''' For each frequency, takes the 2x2 covariance of a real/imaginary pair from a full covariance
    ''' matrix and rotates it onto axes along and across S. It returns the in-phase and quadrature
    ''' standard deviations. Example: S = j gives Re 0 and Im 1, so IUnc is the imaginary part's
    ''' deviation and QUnc the real part's.
    ''' </summary>
    Sub GetIQUnc(ByRef SReal As RealMatrix, ByRef SImag As RealMatrix, ByRef IUnc As RealMatrix, ByRef QUnc As RealMatrix, Covariance As RealMatrix, Index As Int32)
        Dim VarC As New RealMatrix(2, 2)
        Dim RotMatrx As New RealMatrix(2, 2)
        For i As Int32 = 1 To NFreq
            VarC.Fill(0.0)
            ' Index names the real part and Index+1 the imaginary part inside the 12-row block of
            ' frequency i.
            VarC.Element(1, 1) = Covariance.Element(12 * (i - 1) + Index, 12 * (i - 1) + Index)
            VarC.Element(1, 2) = Covariance.Element(12 * (i - 1) + Index, 12 * (i - 1) + Index + 1)
            VarC.Element(2, 1) = Covariance.Element(12 * (i - 1) + Index + 1, 12 * (i - 1) + Index)
            VarC.Element(2, 2) = Covariance.Element(12 * (i - 1) + Index + 1, 12 * (i - 1) + Index + 1)
            Dim Ei As New Complex(SReal.Element(i, 1), SImag.Element(i, 1))
            ' Below 1e-30 the phase is undefined, so the identity rotation is used and the results
            ' are the plain real and imaginary deviations.
            If Abs(Ei) < 1.0E-30 Then
                Ei = toComplex(1, 0)
            Else
                Ei /= Abs(Ei)
            End If
            RotMatrx.Element(1, 1) = Ei.Re
            RotMatrx.Element(1, 2) = Ei.Im
            RotMatrx.Element(2, 1) = -Ei.Im
            RotMatrx.Element(2, 2) = Ei.Re
            ' R·C·Rᵀ is the covariance in the rotated axes; only its diagonal is kept, as the two
            ' variances.
            VarC = RotMatrx * VarC * Transpose(RotMatrx)
            IUnc.Element(i, 1) = Math.Sqrt(VarC.Element(1, 1))
            QUnc.Element(i, 1) = Math.Sqrt(VarC.Element(2, 2))
        Next
    End Sub
    ''' <summary>
    ''' Root of the mean of four variances, for the real and imaginary parts of S12 and S21 (indices
    ''' 3 to 6). Example: 0.01, 0.03, 0.02 and 0.02 sum to 0.08, divided by 4 give 0.02, root about
    ''' 0.141.
    ''' </summary>
    Function GetTransmissionUnc(ByRef JSigma As RealMatrix, ByRef JSigmaBD As RealMatrix)
        Dim Unc As New RealMatrix(NFreq, 1)
        For i As Int32 = 1 To NFreq
            For j As Int32 = 3 To 6
                ' GetVariance builds the whole frequency vector on each call, of which only row i
                ' is used here.
                Unc.Element(i, 1) += GetVariance(JSigma, JSigmaBD, j).Element(i, 1)
            Next
            Unc.Element(i, 1) = Math.Sqrt(Unc.Element(i, 1) / 4)
        Next
        Return Unc
    End Function
    Function GetReflectionUnc(ByRef JSigma As RealMatrix, ByRef JSigmaBD As RealMatrix)
        Dim Unc As New RealMatrix(NFreq, 1)
        ' Same result as the transmission version but over S11 and S22 (indices 1, 2, 7, 8),
        ' summing whole vectors before the per-frequency root.
        Unc = Unc + GetVariance(JSigma, JSigmaBD, 1) + GetVariance(JSigma, JSigmaBD, 2) + GetVariance(JSigma, JSigmaBD, 7) + GetVariance(JSigma, JSigmaBD, 8)
        For i As Int32 = 1 To NFreq
            Unc.Element(i, 1) = Math.Sqrt(Unc.Element(i, 1) / 4)
        Next
        Return Unc
    End Function
    ''' <summary>
    ''' Takes the element-wise square root of what GetVariance returns for a single index, 9 to 12.
    ''' </summary>
    Function GetGainUnc(ByRef JSigma As RealMatrix, ByRef JSigmaBD As RealMatrix, index As Int32)
        Dim Unc As New RealMatrix(NFreq, 1)
        Unc = GetVariance(JSigma, JSigmaBD, index)
        For i As Int32 = 1 To NFreq
            Unc.Element(i, 1) = Math.Sqrt(Unc.Element(i, 1))
        Next
        Return Unc
    End Function
    ''' <summary>
    ''' Sum of squares of one row over every sensitivity column, both kinds pooled: the variance of
    ''' that quantity at each of this form's frequencies.
    ''' </summary>
    Function GetVariance(ByRef JSigma As RealMatrix, ByRef JSigmaBD As RealMatrix, Index As Int32) As RealMatrix
        ' Row 12*(i-1)+Index picks quantity Index at frequency i; for example, NFreq = 2, Index =
        ' 3 and i = 2 give row 15. The two matrices may differ in column count, but both need at
        ' least 12*NFreq rows.
        Dim Var As New RealMatrix(NFreq, 1)
        For i As Int32 = 1 To NFreq
            For j As Int32 = 1 To JSigmaBD.NCols
                Var.Element(i, 1) += JSigmaBD.Element(12 * (i - 1) + Index, j) ^ 2
            Next
            For j As Int32 = 1 To JSigma.NCols
                Var.Element(i, 1) += JSigma.Element(12 * (i - 1) + Index, j) ^ 2
            Next
        Next
        Return Var
    End Function
    ''' <summary>
    ''' Copies quantity Index out of each 12-row frequency block of a single-column solution into an
    ''' NFreq-row column; for example, Index 9 at frequency 3 reads row 33.
    ''' </summary>
    Function GetValues(ByRef Solutions As RealMatrix, Index As Int32) As RealMatrix
        Dim C As New RealMatrix(NFreq, 1)
        For i As Int32 = 1 To NFreq
            C.Element(i, 1) = Solutions.Element(12 * (i - 1) + Index, 1)
        Next
        Return C
    End Function

End Class
