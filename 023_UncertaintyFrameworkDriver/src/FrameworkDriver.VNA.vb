Imports System.Threading.Tasks
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports CustomFormControls
Imports VNAUncertaintySupportModule

Partial Public Class FrameworkDriver

    ''' <summary>
    ''' Runs a VNA calibration set up by VNAUncertaintySupport.Setup: the nominal calibration (with
    ''' InitializeFlag) and DUT corrections, then the sensitivity runs (Covariance) and the Monte-Carlo
    ''' runs of the engine, each followed by the corrections of the DUTs with the resulting error box.
    ''' The corrected DUTs are written as &lt;Results&gt;\&lt;DUT&gt;_0.ext, Covariance\&lt;DUT&gt;_k.ext and
    ''' MonteCarlo\&lt;DUT&gt;_i.ext, the error boxes under Solutions, and one &lt;DUT&gt;.meas per DUT
    ''' gathers them; the mean of the corrected DUTs, when the menu asks for it, is one more as Mean. StatistiCAL (engine 0) is never run in parallel. Problems come back in ErrorReport.
    ''' </summary>
    Public Sub RunVNACalibrationParallel(ByVal InitializeMenu As Integer, ByRef ErrorReport As String, ByVal StartupPath As String, ByVal Support As VNAUncertaintySupport)
        Dim Engine As Object = Support.myCurrentCalibrationEngine
        Dim ResultsDirectory As String = Support.ResultsDirectory_Text
        Dim EngineDirectory As String = ResultsDirectory & "\Initialize"
        Dim InitializeMenuFile As String = EngineDirectory & "\Initialize_Menu.txt"
        If TypeOf Engine Is CalEng_StatistiCAL Then InitializeMenuFile = EngineDirectory & "\Initialize_Menu.scm"
        For Each Folder As String In {ResultsDirectory, EngineDirectory, ResultsDirectory & "\Solutions", ResultsDirectory & "\Solutions\MonteCarlo", ResultsDirectory & "\Solutions\Covariance", ResultsDirectory & "\MonteCarlo", ResultsDirectory & "\Covariance"}
            If Not My.Computer.FileSystem.DirectoryExists(Folder) Then My.Computer.FileSystem.CreateDirectory(Folder)
        Next
        Dim NumberMonteCarloSimulations As Integer = 0
        If Support.MonteCarloAnalysisToolStripMenuItem_Checked AndAlso IsNumericInternational(Support.NumberMonteCarloSimulations_Text) Then
            NumberMonteCarloSimulations = CInt(ValInternational(Support.NumberMonteCarloSimulations_Text))
        End If
        Dim DoInParallel As Boolean = Support.RunCalculationsInParallel And Not TypeOf Engine Is CalEng_StatistiCAL

        ' The nominal calibration and DUTs.
        Dim MLNominal As MechanismList = Support.MechanismListCV
        MLNominal.InitializeFlag = True
        myToolStripDelegate.Invoke("Calculating the nominal calibration.", 0, 100)
        Support.RunCalibration(0, InitializeMenuFile, EngineDirectory, ResultsDirectory & "\Solutions", MLNominal)
        If MLNominal.FatalError Then
            ErrorReport = MLNominal.ErrorReport
            Engine.CloseEngine()
            myToolStripDelegate.Invoke("Exited with error.", 0, 100)
            Exit Sub
        End If
        MLNominal.PreSolution.Write(ResultsDirectory & "\Solutions\ErrorBox_0" & MLNominal.PreSolution.DataType)
        ' DUT d is written as DUTFiles(d) & "_" & index & DUTExtensions(d); the mean of the corrected DUTs,
        ' when asked for, comes after them as "Mean".
        Dim NDUTs As Integer = Support.DUTCount + If(Support.FormAverageOfDUTMeasurementsToolStripMenuItem_Checked, 1, 0)
        Dim DUTFiles(NDUTs - 1), DUTExtensions(NDUTs - 1) As String
        Dim Perturbation(NDUTs - 1) As MeasurementCreation
        For d As Integer = 0 To NDUTs - 1
            DUTFiles(d) = If(d < Support.DUTCount, Support.DUTMeasurementNames(d), "Mean") & Support.DUTSuffix
            DUTExtensions(d) = CType(Support.DUTMeasurements(Math.Min(d, Support.DUTCount - 1)).getSParams(MLNominal), RealMatrix).DataType.Replace("_binary", "")
            Dim FileName As String = ResultsDirectory & "\" & DUTFiles(d) & "_0" & DUTExtensions(d)
            CorrectDUT(Support, d, MLNominal, FileName)
            Perturbation(d) = New MeasurementCreation()
            Perturbation(d).StartNewMenu("VNAUncertainty", My.Application.Info.Version.ToString, myMenuFile, If(d < Support.DUTCount, Support.DUTMeasurementPaths(d), ""))
            Perturbation(d).StuffMainFile(FileName)
        Next
        MLNominal.InitializeFlag = False

        ' The sensitivity runs, one per mechanism, and the Monte-Carlo runs.
        Dim NMechanisms As Integer = 0
        If Support.CovarianceAnalysisToolStripMenuItem_Checked And Not IsNothing(MLNominal.ListOfNames) Then NMechanisms = MLNominal.ListOfNames.Count
        RunVNAPerturbations(Support, MLNominal, NMechanisms, 0, "Covariance", "sensitivity analysis", DoInParallel, InitializeMenuFile, EngineDirectory, DUTFiles, DUTExtensions)
        Dim MLMonteCarlo As MechanismList = Support.MechanismListMC
        MLMonteCarlo.PreSolution = MLNominal.PreSolution
        MLMonteCarlo.EpsEff = MLNominal.EpsEff
        MLMonteCarlo.StoreValuesToCash()
        MLMonteCarlo.InitializeFlag = False
        RunVNAPerturbations(Support, MLMonteCarlo, NumberMonteCarloSimulations, NMechanisms, "MonteCarlo", "Monte-Carlo simulation", DoInParallel, InitializeMenuFile, EngineDirectory, DUTFiles, DUTExtensions)
        Engine.CloseEngine()

        ' The measurements of the corrected DUTs.
        myToolStripDelegate.Invoke("Creating measurements.", 0, 100)
        For d As Integer = 0 To NDUTs - 1
            For k As Integer = 1 To NMechanisms
                Perturbation(d).StuffCVFile(ResultsDirectory & "\Covariance\" & DUTFiles(d) & "_" & k.ToString & DUTExtensions(d), MLNominal.ListOfNames(k - 1), MLNominal.ListOfdofs(k - 1))
            Next
            For i As Integer = 1 To NumberMonteCarloSimulations
                Perturbation(d).StuffMCFile(ResultsDirectory & "\MonteCarlo\" & DUTFiles(d) & "_" & i.ToString & DUTExtensions(d))
            Next
            Perturbation(d).Documentation = Support.myDocumentation
            Perturbation(d).SaveMenuHere(ResultsDirectory & "\" & DUTFiles(d) & ".meas")
        Next
        ErrorReport = MLNominal.ErrorReport
        If MLMonteCarlo.ErrorReport <> "" Then ErrorReport = (ErrorReport & vbCrLf & MLMonteCarlo.ErrorReport).Trim
        If ErrorReport = "" Then
            myToolStripDelegate.Invoke("Results in " & ResultsDirectory & ".", 0, 100)
        Else
            myToolStripDelegate.Invoke("Some errors reported. Results in " & ResultsDirectory & ".", 0, 100)
        End If
    End Sub

    ''' <summary>
    ''' Count perturbed calibrations on MechanismList1 (stepped once per run), each on a slot of its
    ''' own copy of the support when run in parallel, as DriveUncertaintyCalculations does. The engine
    ''' numbers run i as Offset + i, so the runs of the two kinds do not share engine files.
    ''' </summary>
    Private Sub RunVNAPerturbations(ByVal Support As VNAUncertaintySupport, ByVal MechanismList1 As MechanismList, ByVal Count As Integer, ByVal Offset As Integer, ByVal Folder As String, ByVal Title As String,
                                    ByVal DoInParallel As Boolean, ByVal InitializeMenuFile As String, ByVal EngineDirectory As String, ByVal DUTFiles() As String, ByVal DUTExtensions() As String)
        If Count <= 0 Then Exit Sub
        Dim MaxTries As Integer = Math.Min(Environment.ProcessorCount, Count)
        If Not DoInParallel Then MaxTries = 1
        Dim tfac(MaxTries) As Task
        Dim AllSupport(MaxTries) As VNAUncertaintySupport
        Dim AllMechanismList(MaxTries) As MechanismList
        For i = 1 To MaxTries
            If i = 1 Then
                AllMechanismList(i) = MechanismList1
                AllSupport(i) = Support
            Else
                AllMechanismList(i) = CType(AllMechanismList(i - 1).Clone, MechanismList)
                AllSupport(i) = CType(Support.Clone, VNAUncertaintySupport)
            End If
            AllMechanismList(i).IncrementPointer()
        Next
        For myIndex As Integer = 1 To Count + MaxTries
            Dim Index As Integer = myIndex
            Dim LoopNum As Integer = 1 + (myIndex - 1) Mod MaxTries
            If myIndex > MaxTries Then
                If DoInParallel Then tfac(LoopNum).Wait()
                myToolStripDelegate.Invoke("Completed " & Title & " " & (myIndex - MaxTries).ToString & " of " & Count.ToString & ".", myIndex - MaxTries, Count)
                If myIndex <= Count Then
                    For k = 1 To MaxTries
                        AllMechanismList(LoopNum).IncrementPointer()
                    Next
                End If
            End If
            If myIndex <= Count Then
                If DoInParallel Then
                    tfac(LoopNum) = Task.Factory.StartNew(Sub() DoVNAComputation(AllSupport(LoopNum), AllMechanismList(LoopNum), Index, Offset, Folder, InitializeMenuFile, EngineDirectory, DUTFiles, DUTExtensions))
                Else
                    DoVNAComputation(AllSupport(LoopNum), AllMechanismList(LoopNum), Index, Offset, Folder, InitializeMenuFile, EngineDirectory, DUTFiles, DUTExtensions)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' One perturbed calibration: its error box and the DUTs corrected with it.
    ''' </summary>
    Private Sub DoVNAComputation(ByVal Support As VNAUncertaintySupport, ByVal MechanismList1 As MechanismList, ByVal Index As Integer, ByVal Offset As Integer, ByVal Folder As String,
                                 ByVal InitializeMenuFile As String, ByVal EngineDirectory As String, ByVal DUTFiles() As String, ByVal DUTExtensions() As String)
        Dim ResultsDirectory As String = Support.ResultsDirectory_Text
        Support.RunCalibration(Offset + Index, InitializeMenuFile, EngineDirectory, ResultsDirectory & "\Solutions\" & Folder, MechanismList1)
        For d As Integer = 0 To DUTFiles.Length - 1
            CorrectDUT(Support, d, MechanismList1, ResultsDirectory & "\" & Folder & "\" & DUTFiles(d) & "_" & Index.ToString & DUTExtensions(d))
        Next
    End Sub

    ''' <summary>
    ''' Writes DUT d corrected with the error box of MechanismList1 to FileName.
    ''' </summary>
    Private Sub CorrectDUT(ByVal Support As VNAUncertaintySupport, ByVal d As Integer, ByVal MechanismList1 As MechanismList, ByVal FileName As String)
        CorrectedDUT(Support, d, MechanismList1).Write(FileName)
    End Sub

    ''' <summary>
    ''' DUT d corrected with the error box of MechanismList1; d = DUTCount gives the mean of the corrected DUTs.
    ''' </summary>
    Private Function CorrectedDUT(ByVal Support As VNAUncertaintySupport, ByVal d As Integer, ByVal MechanismList1 As MechanismList) As RealMatrix
        If d = Support.DUTCount Then
            Dim Sum As RealMatrix = CorrectedDUT(Support, 0, MechanismList1)
            For i As Integer = 1 To Support.DUTCount - 1
                Sum = Sum + CorrectedDUT(Support, i, MechanismList1)
            Next
            Return Sum / Support.DUTCount
        End If
        Dim Raw As RealMatrix = Support.DUTMeasurements(d).getSParams(MechanismList1)
        Raw.Calibrate(MechanismList1, Support.myCurrentCalibrationEngine.InternalCrosstalkModel)
        Return Raw
    End Function
End Class
