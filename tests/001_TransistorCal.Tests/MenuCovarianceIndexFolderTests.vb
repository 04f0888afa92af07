Imports System.Collections.Generic

Partial Public Class TransistorCalTests
    <Fact>
    Public Sub OpeningAFileThatIsNotAMenuShowsAMessageAndLeavesTheFormAsItWas()
        Dim form As New TransistorCal.Form1()
        form.Show()
        ' Saving the menu first as Problem.cdp fixes the title that the final assertion expects to
        ' survive the failed open.
        Answer({Path.Combine(Dir, "Problem.cdp")}, Sub() Item(Of ToolStripMenuItem)(form, "SaveAsToolStripMenuItem").PerformClick())
        Dim Messages As New List(Of String)
        ' A.s2p holds S-parameter rows written by Save, not a menu, so opening it must fail. The
        ' messages raised during the click are collected in Messages, and the test expects exactly
        ' one.
        Answer({Save("A.s2p", BoxA)}, Sub() Item(Of ToolStripMenuItem)(form, "OpenToolStripMenuItem").PerformClick(), 0, Messages)
        form.Close()
        Assert.Single(Messages)
        Assert.Equal("CalibrateDUT Plus - Problem.cdp", form.Text)
    End Sub

    <Fact>
    Public Sub CovarianceMatricesSavesTheCovarianceOfTheCalculation()
        ' Each S-parameter of the DUT is shifted by a different amount. Here S11 moves by +0.01
        ' and S21 by -0.02i, which gives the two factors used below.
        Dim Perturbed = DUT + TwoPort(New Complex(0.01, 0), New Complex(0, -0.02), New Complex(0.003, 0.001), New Complex(-0.005, 0.004))
        Dim form = Calculated(Perturbed)
        Dim Saved = {"Covariance.bin", "Covariance.txt"}.Select(Function(f) Path.Combine(Dir, "Saved" & f)).ToArray()
        Answer(Saved, Sub() Item(Of ToolStripMenuItem)(form, "CovarianceMatricesToolStripMenuItem").PerformClick())
        form.Close()
        Dim Covariance As New RealMatrix(1, 1)
        Read(Covariance, Saved(1))
        ' There are 12 rows per frequency, so the two test frequencies give a 24 by 24 matrix.
        Assert.Equal(12 * Freqs.Length, Covariance.NRows)
        ' Between frequencies only Jsigma·Jsigmaᵀ adds: Re S11 deviation at the first times Re S21 at the second.
        Near(0.01 * -0.02, Covariance(1, 12 + 6), "Re S11 (1 GHz) with Im S21 (2 GHz)")
    End Sub

    <Fact>
    Public Sub TotalMeasurementsFromAnIndexFolderChosenWithBrowseAreCorrected()
        Dim Folder = Path.Combine(Dir, "Raw_2PortFiles")
        Directory.CreateDirectory(Folder)
        ' Raw0 is the plain cascade A, DUT, B. Raw1 adds 0.01 to S11 only, so the S21 checked at
        ' the end is the same for both.
        Save(Path.Combine(Folder, "Raw0.txt"), CascadeSParams(CascadeSParams(BoxA, DUT), BoxB))
        Save(Path.Combine(Folder, "Raw1.txt"), CascadeSParams(CascadeSParams(BoxA, DUT + TwoPort(New Complex(0.01, 0), New Complex(0, 0), New Complex(0, 0), New Complex(0, 0))), BoxB))
        ' The index line is fixed-width, with fields starting at columns 0, 21 and 75.
        File.WriteAllLines(Path.Combine(Folder, "index.txt"), {"# index", "1".PadRight(21) & "Pert".PadRight(54) & "random"})
        Dim form As New TransistorCal.Form1()
        form.Show()
        Item(Of TextBox)(form, "TextEmbed_SP1").Text = Save("A.s2p", BoxA)
        Item(Of TextBox)(form, "TextEmbed_SP2").Text = Save("B.s2p", BoxB)
        Item(Of TabControl)(form, "TabControl1").SelectedIndex = 1
        ' The tab and total-measurement mode are set before Browse, so the chosen folder goes to
        ' the index-folder input.
        Item(Of ComboBox)(form, "ComboBoxTotal").SelectedIndex = 2
        Answer({Folder}, Sub() Item(Of Button)(form, "ButtonTotalBrowse").PerformClick())
        Answer({}, Sub() Item(Of Button)(form, "ButtonCalculate").PerformClick())
        Dim outFile = Path.Combine(Dir, "Corrected.s2p")
        Answer({outFile}, Sub() Item(Of ToolStripMenuItem)(form, "SummaryToolStripMenuItem1").PerformClick())
        form.Close()
        Dim Result As New RealMatrix(1, 1, ".s2p")
        Read(Result, outFile)
        ' Only Re S21 of the first row is compared with the DUT.
        Near(DUT.Re(2, 1), Result.SMatrix(1).Re(2, 1), "Re S21")
    End Sub
End Class
