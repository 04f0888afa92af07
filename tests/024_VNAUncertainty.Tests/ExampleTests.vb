''' <summary>
''' Help > Load examples: each example archive opens and calibrates its DUT (Run > Calibrate).
''' The examples' standards and DUT went through one error box; the corrected DUT must be the DUT.
''' </summary>
Public Class ExampleTests
    ''' <summary>
    ''' Each case names an example archive and the result file that its calibration writes for the
    ''' DUT.
    ''' </summary>
    <Theory>
    <InlineData("SOL_new", "dut1_0.s1p")>
    <InlineData("SOLT_new", "dut_0.s2p")>
    <InlineData("TSM_new_CalKit", "dut_0.s2p")>
    Public Sub ExampleCalibratesItsDUT(ByVal Example As String, ByVal Result As String)
        ' A fresh folder per run keeps repeated or parallel runs apart, and copying the archive
        ' there keeps the results out of the test's own directory.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "vnaexample_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Archive As String = Path.Combine(Folder, Example & ".vnauncert_archive")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Example & ".vnauncert_archive"), Archive)
        ' The user DLL is looked for beside the test, not beside the test host.
        Dim Form As New Global.VNAUncertainty.VNAUncertainty With {.OutsideDLLPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)}
        Form.Show()
        Form.myOpenMenu(Archive)
        Form.RunCalibration()
        Form.Close()
        ' The results folder is named after the archive file, beside it, with its dot replaced,
        ' such as SOL_new_vnauncert_archive_Results.
        Dim Corrected As New RealMatrix(1, 1, "")
        Corrected.Read(Path.Combine(Folder, Example & "_vnauncert_archive_Results", Result))
        For f = 1 To Corrected.NRows
            ' Row f must give S11 = 0.2 + 0.1f j; for example, row 3 gives 0.2 + 0.3j, within
            ' 1e-5.
            Assert.True(Abs(Corrected.SMatrix(f)(1, 1) - New Complex(0.2, 0.1 * f)) < 0.00001)
            ' Two-port results must also give a constant S21 of 0.6 - 0.3j.
            If Corrected.NPorts = 2 Then Assert.True(Abs(Corrected.SMatrix(f)(2, 1) - New Complex(0.6, -0.3)) < 0.00001)
        Next
    End Sub

    <Fact>
    Public Sub PlainSaveOfAnOpenedArchiveEmbedsADUTMeasurementAddedFromDisk()
        ' Outside the temporary folder, where a plain Save asks first.
        Dim Folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vnasave_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Archive As String = Path.Combine(Folder, "SOL_new.vnauncert_archive")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SOL_new.vnauncert_archive"), Archive)
        Dim Dut2 As String = Path.Combine(Folder, "dut2_raw.s1p")
        ' A five-frequency one-port file in real/imaginary form, with S11 following the same 0.2 +
        ' 0.1f j pattern.
        File.WriteAllLines(Dut2, {"# GHz S RI R 50", "1 0.2 0.1", "2 0.2 0.2", "3 0.2 0.3", "4 0.2 0.4", "5 0.2 0.5"})
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim Form As New Global.VNAUncertainty.VNAUncertainty With {.OutsideDLLPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)}
        Form.Show()
        Form.myOpenMenu(Archive)
        ' The DUT list is a non-public field, so it is reached by reflection; AddToList adds the
        ' file from disk as a user would.
        Dim DUTList As Object = Form.GetType().GetField("flvDUT", Flags).GetValue(Form)
        DUTList.GetType().GetMethod("AddToList").Invoke(DUTList, {Dut2, -1, False})
        ' The Save menu item is a non-public property, and clicking it writes back over the opened
        ' archive.
        CType(Form.GetType().GetProperty("SaveToolStripMenuItem", Flags).GetValue(Form), Windows.Forms.ToolStripMenuItem).PerformClick()
        Form.Close()
        Dim Doc As New Xml.XmlDocument
        Doc.Load(Archive)
        ' After the save, the archive holds two embedded file measurements.
        Assert.Equal(2, Doc.SelectNodes("//DUTMeasurements/Item/SubItem/FileMeasurement").Count)
        Directory.Delete(Folder, True)
    End Sub
End Class
