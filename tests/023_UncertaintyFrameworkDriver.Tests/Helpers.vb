' Building inputs and menus the way the programs do, and running the driver.
Public Module Helpers
    Public Function NewDir(ByVal Name As String) As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "ufd_" & Name & "_" & Guid.NewGuid.ToString("N").Substring(0, 6))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ' A matrix with frequencies 1, 2, ... GHz in column 1 and Cols(f, c) in the others.
    Public Function WriteMatrix(ByVal FileName As String, ByVal NRows As Integer, ByVal NCols As Integer, ByVal Value As Func(Of Integer, Integer, Double)) As String
        Dim M As New RealMatrix(NRows, NCols, Path.GetExtension(FileName))
        For r As Integer = 1 To NRows
            M(r, 1) = r
            For c As Integer = 2 To NCols
                M(r, c) = Value(r, c)
            Next
        Next
        M.Write(FileName, Nothing)
        Return FileName
    End Function

    Public Function ReadMatrix(ByVal FileName As String) As RealMatrix
        Dim M As New RealMatrix(1, 1, Path.GetExtension(FileName))
        M.Read(FileName, Nothing)
        Return M
    End Function

    ' A .meas (as MeasurementCreation writes it) with a nominal file, sensitivity files and
    ' Monte-Carlo files.
    Public Function WriteMeas(ByVal FileName As String, ByVal Main As String, ByVal CV() As String, ByVal MC() As String) As String
        Dim m As New MeasurementCreation
        m.StartNewMenu("Test", "1.0", FileName)
        m.StuffMainFile(Main)
        For i As Integer = 0 To CV.Length - 1
            m.StuffCVFile(CV(i), "Mechanism" & (i + 1).ToString, 0)
        Next
        For Each f As String In MC
            m.StuffMCFile(f)
        Next
        m.SaveMenuHere(FileName)
        Return FileName
    End Function

    ' A .parameter with the given value and standard deviation.
    Public Function Param(ByVal FileName As String, ByVal Value As Double, Optional ByVal Sigma As Double = 0) As String
        MenuModule.CreateBlankParameterMenu(FileName)
        Dim P As New XmlDocument
        P.Load(FileName)
        CType(P.SelectSingleNode("//Controls/MechanismValue"), XmlElement).SetAttribute("ControlText", Value.ToString("R"))
        CType(P.SelectSingleNode("//Controls/DistributionLimits"), XmlElement).SetAttribute("ControlText", Sigma.ToString("R"))
        P.Save(FileName)
        Return FileName
    End Function

    Public Function Near(ByVal a As Double, ByVal b As Double, Optional ByVal Tol As Double = 0.000000001) As Boolean
        Return Math.Abs(a - b) <= Tol * (1 + Math.Abs(a))
    End Function

    ' Saves a .post menu from the Post Processor form with the given post processor and inputs.
    Public Function SavePost(ByVal FileName As String, ByVal Group As Integer, ByVal Type As Integer, ByVal Inputs() As String, Optional ByVal Multiple() As String = Nothing, Optional ByVal Pull1 As Integer = -1) As XmlDocument
        Dim f As New PostProcessor.PostProcessor
        f.Show()
        f.StartNewMenu(Group, Type)
        If Pull1 >= 0 Then ControlOf(Of ComboBox)(f, "ComboBox1").SelectedIndex = Pull1
        For i As Integer = 0 To Inputs.Length - 1
            f.StuffMainFile(Inputs(i), i)
        Next
        If Multiple IsNot Nothing Then
            For Each m As String In Multiple
                f.StuffMultipleMeasurementsFile(m)
            Next
        End If
        f.SaveMenuHere(FileName)
        f.Close()
        Dim Doc As New XmlDocument
        Doc.Load(FileName)
        ' The calculators (the .meas viewer) are not opened after the run.
        CType(Doc.DocumentElement.SelectSingleNode("MenuStripItems/CloseCalculators"), XmlElement).SetAttribute("Checked", "True")
        Return Doc
    End Function

    Public Function ControlOf(Of T As Control)(ByVal f As Form, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    ' Runs the post processor of the menu into Results with NMonteCarlo simulations.
    Public Sub RunPost(ByVal Doc As XmlDocument, ByVal Results As String, ByVal Name As String, ByVal NMonteCarlo As Integer)
        Dim Driver As New UncertaintyFrameworkDriver.FrameworkDriver(AddressOf Progress, "", True, Name & ".post")
        Driver.CalculatePostProcessorResult(Doc, Name, Results, 0, 0, NMonteCarlo)
        Assert.Equal("", Driver.ErrorReport)
    End Sub

    Private Sub Progress(ByVal Text As String, ByVal Value As Integer, ByVal Max As Integer)
    End Sub
End Module
