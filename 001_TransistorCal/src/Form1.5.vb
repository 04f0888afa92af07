' Turns a calibration solution and its uncertainty matrices into plots, text tables and a set of
' perturbed two-port files. Each routine reads Solution.txt from a working directory, which
' defaults to a Temp folder under the user's application data. The uncertainty routines also read
' the JsigmaBD and Jsigma binary files tagged by Qualifier from the same folder. Every output
' column is aligned row by row with the form-level Freq and NFreq, and the loaded files must
' describe that same frequency grid. With ShowGraph set, plot windows open and no text tables are
' written; otherwise the tables are written, and PNG files are saved in both cases.
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions


Imports Microsoft.Win32
Imports System.IO
Imports System.Windows.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces three views of one complex quantity, with the real part at solution entry Index and
    ''' the imaginary part at Index+1. The views are linear magnitude with in-phase and quadrature
    ''' uncertainties, magnitude in dB with upper and lower bounds, and phase in degrees with
    ''' bounds.
    ''' </summary>
    Sub PlotSij(Index As Integer, Label As String, ShowGraph As Boolean, Optional WorkingDir As String = "", Optional Qualifier As String = "")
        'Index must indicate in-phase component 
        If WorkingDir = "" Then WorkingDir = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Temp" 'For debugging use working dir indicated
        Dim Sol As New RealMatrix(1, 1)
        Dim JSigma4 As New RealMatrix(1, 1)
        Dim JSigmaBD4 As New RealMatrix(1, 1)
        Dim X As New RealMatrix(NFreq, 1)
        Dim OutputStrings(1) As String
        Dim UncInPhase As New RealMatrix(NFreq, 1)
        Dim UncQuadPhase As New RealMatrix(NFreq, 1)
        Dim CC As New ComplexMatrix(NFreq, 1)

        OutputStrings(0) = "!PELSALIO CalibrateDUT Plus"

        Dim SolutionFileName As String = WorkingDir & "\Solution.txt"

        Dim PlotComplex As Plot, minYmag As Double, Step1 As Double, MagAbsS11 As RealMatrix, PlotMag As Plot, PlotPhase As Plot

        ' The solution and both uncertainty matrices feed every column below, so they must come
        ' from the same run as the current Freq grid.
        Read(Sol, SolutionFileName)
        ReadBinary(JSigmaBD4, WorkingDir & "\JsigmaBD" & Qualifier & ".bin")
        ReadBinary(JSigma4, WorkingDir & "\Jsigma" & Qualifier & ".bin")


        'Complex rectangular S11
        X = Augment(Freq, GetValues(Sol, Index))
        X = Augment(X, GetValues(Sol, Index + 1))
        ' X grows by one column per Augment. This gives 1 frequency, 2–3 real and imaginary value,
        ' 4–5 their standard uncertainties, and 6–7 those times k95; the column numbers used later
        ' (8 to 11) depend on this exact order.
        X = Augment(X, GetStdUnc(JSigma4, JSigmaBD4, Index)) 'Real
        X = Augment(X, GetStdUnc(JSigma4, JSigmaBD4, Index + 1)) 'Imag
        X = Augment(X, k95 * GetStdUnc(JSigma4, JSigmaBD4, Index)) ' 95% conf real
        X = Augment(X, k95 * GetStdUnc(JSigma4, JSigmaBD4, Index + 1)) 'Conf Imag
        ' GetIQUnc fills UncInPhase and UncQuadPhase, which become columns 8 and 9, with their k95
        ' multiples in 10 and 11. Both matrices are reused as scratch buffers further down.
        GetIQUnc(GetValues(Sol, Index), GetValues(Sol, Index + 1), UncInPhase, UncQuadPhase, JSigma4, JSigmaBD4, Index)
        X = Augment(X, UncInPhase)
        X = Augment(X, UncQuadPhase)
        X = Augment(X, k95 * UncInPhase)
        X = Augment(X, k95 * UncQuadPhase)

        OutputStrings(1) = "!Frequency (GHz), Re(" & Label & "), Im(" & Label & "), Std unc real part, Std unc imag part, 95% conf real part, 95% conf imag part, Std unc in-phase comp, Std unc quadrature comp, 95% conf in-phase comp, 95% conf quadrature comp"
        If Not ShowGraph Then Write(X, WorkingDir & "\" & Label & ".txt", OutputStrings)
        PlotComplex = New Plot("Frequency (GHz)", Label & " (linear)", FileNameProposal, False, XMAx, XStep)
        ' CC is rebuilt as column 2 plus i times column 3, the complex value whose magnitude is
        ' the main curve.
        CC = toComplex(0, 1) * X.Vector(3)
        CC = X.Vector(2) + CC
        PlotComplex.AddCurve(Freq, Abs(CC), Label)
        PlotComplex.AddCurve(Freq, X.Vector(8), "In-Phase Standard Uncertainty")
        PlotComplex.AddCurve(Freq, X.Vector(9), "Quadrature Standard Uncertainty")
        PlotComplex.AddCurve(Freq, X.Vector(10), "In-Phase 95% Confidence Level")
        PlotComplex.AddCurve(Freq, X.Vector(11), "Quadrature 95% Confidence Level")
        If ShowGraph Then PlotComplex.Show()
        PlotComplex.SaveToFile(WorkingDir & "\" & Label & ".png")


        ' Finds the smallest positive value, capped at 1, among the magnitude and the two lower
        ' bounds (magnitude minus columns 8 and 10). Step1 then drops by factors of ten from 10
        ' until it is at or below that minimum. For example, a minimum of 0.003 gives 10, 1, 0.1,
        ' 0.01, 0.001; if nothing is positive the minimum stays 1 and Step1 ends at 1.
        minYmag = 1
        Step1 = 10
        MagAbsS11 = New RealMatrix(NFreq, 1)
        MagAbsS11 = Abs(CC)
        For I = 1 To NFreq
            If MagAbsS11.Element(I, 1) > 0 And MagAbsS11.Element(I, 1) < minYmag Then minYmag = MagAbsS11.Element(I, 1)
            If MagAbsS11.Element(I, 1) - X.Element(I, 8) > 0 And MagAbsS11.Element(I, 1) - X.Element(I, 8) < minYmag Then minYmag = MagAbsS11.Element(I, 1) - X.Element(I, 8)
            If MagAbsS11.Element(I, 1) - X.Element(I, 10) > 0 And MagAbsS11.Element(I, 1) - X.Element(I, 10) < minYmag Then minYmag = MagAbsS11.Element(I, 1) - X.Element(I, 10)
        Next I
        Do Until Step1 <= minYmag
            Step1 = Step1 / 10
        Loop

        'Plot dB version of magnitude


        For I = 1 To NFreq
            ' UncInPhase and UncQuadPhase now hold the lower standard and 95% bounds, both taken
            ' from the in-phase columns 8 and 10. Any bound at or below zero is replaced by Step1,
            ' so the dB conversion always receives a positive value that still sits at the plot's
            ' scale.
            UncInPhase.Element(I, 1) = MagAbsS11.Element(I, 1) - X.Element(I, 8)
            If UncInPhase.Element(I, 1) <= 0 Then UncInPhase.Element(I, 1) = Step1
            UncQuadPhase.Element(I, 1) = MagAbsS11.Element(I, 1) - X.Element(I, 10)
            If UncQuadPhase.Element(I, 1) <= 0 Then UncQuadPhase.Element(I, 1) = Step1
        Next I
        PlotMag = New Plot("Frequency (GHz)", Label & " (dB)", FileNameProposal, False, XMAx, XStep)
        PlotMag.AddCurve(Freq, dB(MagAbsS11), Label, 0, 0, False, True)
        ' Upper bounds add the same in-phase columns to the magnitude and stay positive, so they
        ' need no clamping.
        PlotMag.AddCurve(Freq, dB(MagAbsS11 + X.Vector(8)), "Standard Uncertainty", 2, 0, True, True)
        PlotMag.AddCurve(Freq, dB(UncInPhase), "", 2, 0, True, True)
        PlotMag.AddCurve(Freq, dB(MagAbsS11 + X.Vector(10)), "95% Confidence Limits", 1, 0, True, True)
        PlotMag.AddCurve(Freq, dB(UncQuadPhase), "", 1, 0, True, True)
        If ShowGraph Then PlotMag.Show()
        PlotMag.SaveToFile(WorkingDir & "\" & Label & "_dB.png")
        If Not ShowGraph Then
            Dim XX As New RealMatrix(NFreq, 6)
            ' The table repeats the five plotted curves after frequency: magnitude, upper and
            ' lower standard bound, upper and lower 95% bound.
            OutputStrings(1) = "!Frequency (GHz), " & Label & " (dB), + std unc, - std unc, +95% conf, -95% conf"
            XX.Vector(1) = Freq
            XX.Vector(2) = dB(MagAbsS11)
            XX.Vector(3) = dB(MagAbsS11 + X.Vector(8))
            XX.Vector(4) = dB(UncInPhase)
            XX.Vector(5) = dB(MagAbsS11 + X.Vector(10))
            XX.Vector(6) = dB(UncQuadPhase)
            Write(XX, WorkingDir & "\" & Label & "_dB.txt", OutputStrings)
        End If


        ' Turns the quadrature uncertainties (columns 9 and 11) into phase spreads in degrees by
        ' dividing by the magnitude, a small-angle estimate. For instance, 0.01 on a magnitude of
        ' 0.5 gives 0.02 rad, about 1.15 degrees.
        For I = 1 To NFreq
            UncInPhase.Element(I, 1) = 180 / Math.PI * X.Element(I, 9) / MagAbsS11.Element(I, 1)
            UncQuadPhase.Element(I, 1) = 180 / Math.PI * X.Element(I, 11) / MagAbsS11.Element(I, 1)
        Next I
        PlotPhase = New Plot("Frequency (GHz)", Label & " (degrees)", FileNameProposal, False, XMAx, XStep)
        ' Phase bands are symmetric, the phase plus and minus the angles just computed.
        PlotPhase.AddCurve(Freq, Phase(CC), Label, 0, 0, False, True)
        PlotPhase.AddCurve(Freq, Phase(CC) + UncInPhase, "Standard Uncertainty", 2, 0, True, True)
        PlotPhase.AddCurve(Freq, Phase(CC) - UncInPhase, "", 2, 0, True, True)
        PlotPhase.AddCurve(Freq, Phase(CC) + UncQuadPhase, "95% Confidence Limits", 1, 0, True, True)
        PlotPhase.AddCurve(Freq, Phase(CC) - UncQuadPhase, "", 1, 0, True, True)
        If ShowGraph Then PlotPhase.Show()
        PlotPhase.SaveToFile(WorkingDir & "\" & Label & "_Phase.png")
        If Not ShowGraph Then
            Dim XX As New RealMatrix(NFreq, 6)
            ' Same column layout as the dB table, with angles in place of dB values.
            OutputStrings(1) = "!Frequency (GHz), " & Label & " (degrees), + std unc, - std unc, +95% conf, -95% conf"
            XX.Vector(1) = Freq
            XX.Vector(2) = Phase(CC)
            XX.Vector(3) = Phase(CC) + UncInPhase
            XX.Vector(4) = Phase(CC) - UncInPhase
            XX.Vector(5) = Phase(CC) + UncQuadPhase
            XX.Vector(6) = Phase(CC) - UncQuadPhase
            Write(XX, WorkingDir & "\" & Label & "_degrees.txt", OutputStrings)
        End If


    End Sub

    ''' <summary>
    ''' Writes the nominal S-parameters and one perturbed copy per column of each uncertainty matrix
    ''' as .s2p files in a MUF subfolder. All of them are registered in a Measurement menu that is
    ''' then saved. CalibrationName, which defaults to WorkingDir, prefixes the label of each
    ''' perturbed file.
    ''' </summary>
    Sub CreateMUF_SPar(Optional WorkingDir As String = "", Optional Qualifier As String = "", Optional CalibrationName As String = "", Optional ByVal DUTName As String = "")
        If WorkingDir = "" Then WorkingDir = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Temp" 'For debugging use working dir indicated
        Dim Sol As New RealMatrix(1, 1)
        Dim JSigma4 As New RealMatrix(1, 1)
        Dim JSigmaBD4 As New RealMatrix(1, 1)
        Dim XX As New RealMatrix(NFreq, 9)
        Dim SParTemp As New RealMatrix(NFreq, 9)


        If CalibrationName = "" Then CalibrationName = WorkingDir
        Dim SolutionFileName As String = WorkingDir & "\Solution.txt"


        Dim A As Measurement.Measurement

        Read(Sol, SolutionFileName)
        ReadBinary(JSigmaBD4, WorkingDir & "\JsigmaBD" & Qualifier & ".bin")
        ReadBinary(JSigma4, WorkingDir & "\Jsigma" & Qualifier & ".bin")

        ' Columns 2–9 take solution entries 1, 2, 5, 6, 3, 4, 7, 8, so entries 3–4 and 5–6 trade
        ' places. The perturbation loops use the same mapping, which keeps each perturbed file
        ' aligned column by column with this nominal one.
        XX.Vector(1) = Freq
        XX.Vector(2) = GetValues(Sol, 1)
        XX.Vector(3) = GetValues(Sol, 2)
        XX.Vector(4) = GetValues(Sol, 5)
        XX.Vector(5) = GetValues(Sol, 6)
        XX.Vector(6) = GetValues(Sol, 3)
        XX.Vector(7) = GetValues(Sol, 4)
        XX.Vector(8) = GetValues(Sol, 7)
        XX.Vector(9) = GetValues(Sol, 8)

        ' The MUF folder must exist before the first file is written into it.
        If Not My.Computer.FileSystem.DirectoryExists(WorkingDir & "\MUF") Then My.Computer.FileSystem.CreateDirectory(WorkingDir & "\MUF")

        ' Spar_0 is the nominal file; perturbed files are numbered from 1.
        XX.Write(WorkingDir & "\MUF\Spar_0.s2p")

        'Sets up .meas file
        A = New Measurement.Measurement
        A.Show()
        A.StartNewMenu(My.Application.Info.AssemblyName, My.Application.Info.Version.ToString, MenuFile)
        ' The nominal file is registered as the main file before any perturbed file is added.
        A.StuffMainFile(WorkingDir & "\MUF\Spar_0.s2p")
        SParTemp.Vector(1) = Freq
        ' Each column J is one perturbation, and rows come in blocks of 12 per frequency, of which
        ' offsets 1–8 are added in the nominal mapping's order. For frequency 3 the block starts
        ' after row 24, so rows 25, 26, 29, 30, 27, 28, 31, 32 are used. Columns 2–9 of SParTemp
        ' are fully overwritten on every pass, while column 1 keeps Freq.
        For J = 1 To JSigmaBD4.NCols
            For I = 1 To NFreq
                SParTemp.Element(I, 2) = XX.Element(I, 2) + JSigmaBD4.Element(12 * (I - 1) + 1, J)
                SParTemp.Element(I, 3) = XX.Element(I, 3) + JSigmaBD4.Element(12 * (I - 1) + 2, J)
                SParTemp.Element(I, 4) = XX.Element(I, 4) + JSigmaBD4.Element(12 * (I - 1) + 5, J)
                SParTemp.Element(I, 5) = XX.Element(I, 5) + JSigmaBD4.Element(12 * (I - 1) + 6, J)
                SParTemp.Element(I, 6) = XX.Element(I, 6) + JSigmaBD4.Element(12 * (I - 1) + 3, J)
                SParTemp.Element(I, 7) = XX.Element(I, 7) + JSigmaBD4.Element(12 * (I - 1) + 4, J)
                SParTemp.Element(I, 8) = XX.Element(I, 8) + JSigmaBD4.Element(12 * (I - 1) + 7, J)
                SParTemp.Element(I, 9) = XX.Element(I, 9) + JSigmaBD4.Element(12 * (I - 1) + 8, J)
            Next I
            SParTemp.Write(WorkingDir & "\MUF\Spar_" & J.ToString & ".s2p")
            A.StuffCVFile(WorkingDir & "\MUF\Spar_" & J.ToString & ".s2p", CalibrationName & "_JsigmaBD" & J.ToString)
        Next J
        ' Jsigma files continue the numbering after the JsigmaBD ones. With 3 JsigmaBD columns and
        ' 4 Jsigma columns, Spar_1 to Spar_3 come from the first matrix and Spar_4 to Spar_7 from
        ' the second.
        For J = 1 To JSigma4.NCols
            For I = 1 To NFreq
                SParTemp.Element(I, 2) = XX.Element(I, 2) + JSigma4.Element(12 * (I - 1) + 1, J)
                SParTemp.Element(I, 3) = XX.Element(I, 3) + JSigma4.Element(12 * (I - 1) + 2, J)
                SParTemp.Element(I, 4) = XX.Element(I, 4) + JSigma4.Element(12 * (I - 1) + 5, J)
                SParTemp.Element(I, 5) = XX.Element(I, 5) + JSigma4.Element(12 * (I - 1) + 6, J)
                SParTemp.Element(I, 6) = XX.Element(I, 6) + JSigma4.Element(12 * (I - 1) + 3, J)
                SParTemp.Element(I, 7) = XX.Element(I, 7) + JSigma4.Element(12 * (I - 1) + 4, J)
                SParTemp.Element(I, 8) = XX.Element(I, 8) + JSigma4.Element(12 * (I - 1) + 7, J)
                SParTemp.Element(I, 9) = XX.Element(I, 9) + JSigma4.Element(12 * (I - 1) + 8, J)
            Next I
            SParTemp.Write(WorkingDir & "\MUF\Spar_" & (JSigmaBD4.NCols + J).ToString & ".s2p")
            A.StuffCVFile(WorkingDir & "\MUF\Spar_" & (JSigmaBD4.NCols + J).ToString & ".s2p", CalibrationName & "_Jsigma" & J.ToString & ".s2p")
        Next J

        ' The menu is saved under a fixed name and, when the DUT name has a non-empty base name,
        ' saved again under that base name before the window closes.
        A.SaveMenuHere(WorkingDir & "\MUF\Spar.meas")

        If Not DUTName = "" Then
            Dim DUTShort As String = Path.GetFileNameWithoutExtension(DUTName)
            If Not DUTShort = "" Then
                A.SaveMenuHere(WorkingDir & "\MUF\" & DUTShort & ".meas")
            End If
        End If
        A.Close()


    End Sub

    ''' <summary>
    ''' Plots one real gain, solution entry Index, in dB with standard and 95% bounds, clamping
    ''' lower bounds the same way PlotSij does.
    ''' </summary>
    Public Sub PlotGain(Index As Integer, Label As String, LongLabel As String, ShowGraph As Boolean, Optional WorkingDir As String = "", Optional Qualifier As String = "")
        If WorkingDir = "" Then WorkingDir = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Temp" 'For debugging use working dir indicated
        Dim Sol As New RealMatrix(1, 1)
        Dim JSigma4 As New RealMatrix(1, 1)
        Dim JSigmaBD4 As New RealMatrix(1, 1)
        Dim X As New RealMatrix(NFreq, 1)
        Dim OutputStrings(1) As String
        Dim Y As New RealMatrix(NFreq, 1)
        Dim Z As New RealMatrix(NFreq, 1)
        Dim PlotComplex As Plot

        OutputStrings(0) = "!PELSALIO CalibrateDUT Plus"

        Dim SolutionFileName As String = WorkingDir & "\Solution.txt"


        Read(Sol, SolutionFileName)
        ReadBinary(JSigmaBD4, WorkingDir & "\JsigmaBD" & Qualifier & ".bin")
        ReadBinary(JSigma4, WorkingDir & "\Jsigma" & Qualifier & ".bin")


        Dim Step1 As Double, minY As Double


        ' X columns are frequency, value, standard uncertainty and k95 times that uncertainty.
        X = Augment(Freq, GetValues(Sol, Index))
        X = Augment(X, GetStdUnc(JSigma4, JSigmaBD4, Index))
        X = Augment(X, k95 * GetStdUnc(JSigma4, JSigmaBD4, Index))

        OutputStrings(1) = "!Frequency (GHz), " & LongLabel & " (linear), Standard uncertainty in gain, 95% confidence interval"
        If Not ShowGraph Then Write(X, WorkingDir & "\" & Label & ".txt", OutputStrings)

        ' Step1 becomes the largest power of ten from 10 downward that is not above the smallest
        ' positive value (capped at 1) among the gain and its two lower bounds. It replaces any
        ' non-positive lower bound in Y and Z.
        minY = 1
        Step1 = 10
        For I = 1 To NFreq
            If X.Element(I, 2) > 0 And X.Element(I, 2) < minY Then minY = X.Element(I, 2)
            If X.Element(I, 2) - X.Element(I, 3) > 0 And X.Element(I, 2) - X.Element(I, 3) < minY Then minY = X.Element(I, 2) - X.Element(I, 3)
            If X.Element(I, 2) - X.Element(I, 4) > 0 And X.Element(I, 2) - X.Element(I, 4) < minY Then minY = X.Element(I, 2) - X.Element(I, 4)
        Next I
        Do Until Step1 <= minY
            Step1 = Step1 / 10
        Loop

        For I = 1 To NFreq
            Y.Element(I, 1) = X.Element(I, 2) - X.Element(I, 3)
            If Y.Element(I, 1) <= 0 Then Y.Element(I, 1) = Step1
            Z.Element(I, 1) = X.Element(I, 2) - X.Element(I, 4)
            If Z.Element(I, 1) <= 0 Then Z.Element(I, 1) = Step1
        Next I
        PlotComplex = New Plot("Frequency (GHz)", LongLabel & " (dB)", FileNameProposal, False, XMAx, XStep)
        Dim DBFactor As Double
        ' Index 10 gets the full dB value and every other Index is halved. This matches PlotGains,
        ' which plots entry 10 (the h21 magnitude) with plain dB and halves the other gains.
        DBFactor = 0.5
        If Index = 10 Then DBFactor = 1.0
        PlotComplex.AddCurve(Freq, DBFactor * dB(X.Vector(2)), LongLabel, 0, 0, False, True)
        PlotComplex.AddCurve(Freq, DBFactor * dB(X.Vector(2) + X.Vector(3)), "Standard Uncertainty", 2, 0, True, True)
        PlotComplex.AddCurve(Freq, DBFactor * dB(Y), "", 2, 0, True, True)
        PlotComplex.AddCurve(Freq, DBFactor * dB(X.Vector(2) + X.Vector(4)), "95% Confidence Limits", 1, 0, True, True)
        PlotComplex.AddCurve(Freq, DBFactor * dB(Z), "", 1, 0, True, True)
        If ShowGraph Then PlotComplex.Show()
        PlotComplex.SaveToFile(WorkingDir & "\" & Label & ".png")

        Dim XX As New RealMatrix(1, 1)

        ' The nested Augment builds the same six curves that were plotted, factor included, so the
        ' text table matches the graph.
        XX = Augment(Freq, Augment(DBFactor * dB(X.Vector(2)), Augment(DBFactor * dB(X.Vector(2) + X.Vector(3)), Augment(DBFactor * dB(Y), Augment(DBFactor * dB(X.Vector(2) + X.Vector(4)), DBFactor * dB(Z))))))

        OutputStrings(1) = "!Frequency (GHz), " & LongLabel & " (dB), plus standard uncertainty in gain, minus standard uncertainty in gain, plus 95% confidence interval, minus 95% confidence interval"
        If Not ShowGraph Then
            Write(XX, WorkingDir & "\" & Label & "_dB.txt", OutputStrings)
        End If
    End Sub
    ''' <summary>
    ''' Plots solution entries 9 to 12, the four gains named in the header, on one dB axis without
    ''' uncertainty bands.
    ''' </summary>
    Public Sub PlotGains(ShowGraph As Boolean, Optional WorkingDir As String = "")
        If WorkingDir = "" Then WorkingDir = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Temp" 'For debugging use working dir indicated
        Dim Sol As New RealMatrix(1, 1)
        Dim X As New RealMatrix(NFreq, 1)
        Dim OutputStrings(1) As String
        Dim PlotComplex As Plot

        OutputStrings(0) = "!PELSALIO CalibrateDUT Plus"

        Dim SolutionFileName As String = WorkingDir & "\Solution.txt"


        Read(Sol, SolutionFileName)
        X = Augment(Freq, GetValues(Sol, 9))
        X = Augment(X, GetValues(Sol, 10))
        X = Augment(X, GetValues(Sol, 11))
        X = Augment(X, GetValues(Sol, 12))

        OutputStrings(1) = "!Frequency (GHz), Mason's Unilateral Gain U (linear), Magnitude of h21 (linear)," & _
            "Maximum stable gain MSG (linear), Maximum available gain Gmax (linear)"
        If Not ShowGraph Then Write(X, WorkingDir & "\Gains.txt", OutputStrings)

        PlotComplex = New Plot("Frequency (GHz)", "Gain (dB)", FileNameProposal, False, XMAx, XStep)
        ' U, MSG and Gmax use half the dB value and h21 uses the full value, the same factor rule
        ' PlotGain applies.
        PlotComplex.AddCurve(Freq, 0.5 * dB(X.Vector(2)), "U")
        PlotComplex.AddCurve(Freq, dB(X.Vector(3)), "magh21")
        PlotComplex.AddCurve(Freq, 0.5 * dB(X.Vector(4)), "MSG")
        PlotComplex.AddCurve(Freq, 0.5 * dB(X.Vector(5)), "Gmax")
        If ShowGraph Then PlotComplex.Show()
        PlotComplex.SaveToFile(WorkingDir & "\Gains.png")

    End Sub

End Class
