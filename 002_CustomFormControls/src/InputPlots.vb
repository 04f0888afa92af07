' Collects S-parameter curves from the calibration inputs of repeated simulations and turns them
' into plots for later display and saving. The constructor stores the port models and the before-
' and after-calibration definition and measurement objects. It then creates four Plot objects per
' input: transmission and reflection, each in a covariance and a Monte-Carlo variant. PlotInputs
' asks every input object for its S-parameters and appends one curve per plot, labelled with the
' simulation count, so calling it once per simulation overlays the runs. WrapUpPlots comes last:
' it can show every plot, and it always writes each one to a PNG file.
Imports Complex_Number_Class

Public Class InputPlots
    ''' <summary>
    ''' Port model objects are indexed 0 to 3 in the order Test Port 1, DUT Port 1, Test Port 2, DUT
    ''' Port 2. The constructor replaces this array with the caller's, so its declared size has no
    ''' effect. Each element must expose getSParams, which is called late-bound because the element
    ''' type is Object.
    ''' </summary>
    Private myPortModels(5) As Object
    ''' <summary>
    ''' PlotInputs reads each measurement array with the same index as its matching model array.
    ''' Each measurement array must therefore hold at least as many entries as the model array it is
    ''' paired with.
    ''' </summary>
    Private myBeforeCalibrationModels() As Object
    Private myBeforeCalibrationMeasurements() As Object
    Private myAfterCalibrationModels() As Object
    Private myAfterCalibrationMeasurements() As Object

    ''' <summary>
    ''' Covariance-analysis transmission plots, one per input; the constructor fills only indices 0
    ''' to 3 of the port array.
    ''' </summary>
    Private myPortModelsPlot(5) As Plot
    Private myBeforeCalibrationModelsPlot() As Plot
    Private myBeforeCalibrationMeasurementsPlot() As Plot
    Private myAfterCalibrationModelsPlot() As Plot
    Private myAfterCalibrationMeasurementsPlot() As Plot

    ''' <summary>
    ''' Covariance-analysis reflection plots, paired index for index with the transmission plots
    ''' above.
    ''' </summary>
    Private myPortModelsPlotR(5) As Plot
    Private myBeforeCalibrationModelsPlotR() As Plot
    Private myBeforeCalibrationMeasurementsPlotR() As Plot
    Private myAfterCalibrationModelsPlotR() As Plot
    Private myAfterCalibrationMeasurementsPlotR() As Plot

    ''' <summary>
    ''' Monte-Carlo transmission plots; the port array here has exactly four slots, matching the 0
    ''' to 3 loops.
    ''' </summary>
    Private myPortModelsPlot_MC(3) As Plot
    Private myBeforeCalibrationModelsPlot_MC() As Plot
    Private myBeforeCalibrationMeasurementsPlot_MC() As Plot
    Private myAfterCalibrationModelsPlot_MC() As Plot
    Private myAfterCalibrationMeasurementsPlot_MC() As Plot

    ''' <summary>
    ''' Monte-Carlo reflection plots; as with the other port arrays, only slots 0 to 3 are filled
    ''' and used by the loops.
    ''' </summary>
    Private myPortModelsPlot_MCR(5) As Plot
    Private myBeforeCalibrationModelsPlot_MCR() As Plot
    Private myBeforeCalibrationMeasurementsPlot_MCR() As Plot
    Private myAfterCalibrationModelsPlot_MCR() As Plot
    Private myAfterCalibrationMeasurementsPlot_MCR() As Plot

    ''' <summary>
    ''' Builds every Plot up front, so PlotInputs only appends curves and WrapUpPlots only shows and
    ''' saves them. The stored arrays are the caller's own array objects, so elements the caller
    ''' changes later are seen here.
    ''' </summary>
    Public Sub New(ByVal PortModels() As Object, ByVal BeforeCalibrationModels() As Object, ByVal BeforeCalibrationMeasurements() As Object, _
           ByVal AfterCalibrationModels() As Object, ByVal AfterCalibrationMeasurements() As Object, ByVal DUTMeasurements() As Object)
        myPortModels = PortModels
        myBeforeCalibrationModels = BeforeCalibrationModels
        myBeforeCalibrationMeasurements = BeforeCalibrationMeasurements
        myAfterCalibrationModels = AfterCalibrationModels
        myAfterCalibrationMeasurements = AfterCalibrationMeasurements

        ' Titles for the four port plots. The same order is repeated in WrapUpPlots and
        ' PlotInputs, so changing one list without the others mislabels plots and files.
        Dim portmodeltitle() As String = {"Test Port 1", "DUT Port 1", "Test Port 2", "DUT Port 2"}

        ' Each port gets four plots: covariance and Monte-Carlo, each with transmission and
        ' reflection axes.
        For i As Integer = 0 To 3
            myPortModelsPlot(i) = New Plot("Frequency (GHz)", "Transmission (dB)", portmodeltitle(i) & " (covariance analysis)", False, 0, 0)
            myPortModelsPlotR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", portmodeltitle(i) & " (covariance analysis)", False, 0, 0)
            myPortModelsPlot_MC(i) = New Plot("Frequency (GHz)", "Transmission (dB)", portmodeltitle(i) & " (Monte-Carlo analysis)", False, 0, 0)
            myPortModelsPlot_MCR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", portmodeltitle(i) & " (Monte-Carlo analysis)", False, 0, 0)
        Next i

        ' The measurement plot arrays are sized from the model count, not the measurement count.
        ' Count - 1 is the upper bound, so 3 definitions give indices 0 to 2 in each array. An
        ' empty model array gives an upper bound of -1, which ReDim turns into zero-length arrays,
        ' and the loop below then does nothing.
        ReDim myBeforeCalibrationModelsPlot(myBeforeCalibrationModels.Count - 1), myBeforeCalibrationModelsPlotR(myBeforeCalibrationModels.Count - 1), _
            myBeforeCalibrationModelsPlot_MC(myBeforeCalibrationModels.Count - 1), myBeforeCalibrationModelsPlot_MCR(myBeforeCalibrationModels.Count - 1), _
            myBeforeCalibrationMeasurementsPlot(myBeforeCalibrationModels.Count - 1), myBeforeCalibrationMeasurementsPlotR(myBeforeCalibrationModels.Count - 1), _
            myBeforeCalibrationMeasurementsPlot_MC(myBeforeCalibrationModels.Count - 1), myBeforeCalibrationMeasurementsPlot_MCR(myBeforeCalibrationModels.Count - 1)

        ' Titles carry the zero-based index i, so the first entry is labelled "Before Calibration
        ' Definition 0".
        For i As Integer = 0 To myBeforeCalibrationModels.Count - 1
            myBeforeCalibrationModelsPlot(i) = New Plot("Frequency (GHz)", "Transmission (dB)", _
                "Before Calibration Definition " & i.ToString & " (covariance analysis)", False, 0, 0)
            myBeforeCalibrationModelsPlotR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", _
                "Before Calibration Definition " & i.ToString & " (covariance analysis)", False, 0, 0)
            myBeforeCalibrationModelsPlot_MC(i) = New Plot("Frequency (GHz)", "Transmission (dB)", _
                    "Before Calibration Definition " & i.ToString & " (Monte-Carlo analysis)", False, 0, 0)
            myBeforeCalibrationModelsPlot_MCR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", _
                    "Before Calibration Definition " & i.ToString & " (Monte-Carlo analysis)", False, 0, 0)
            myBeforeCalibrationMeasurementsPlot(i) = New Plot("Frequency (GHz)", "Transmission (dB)", _
                "Before Calibration Measurement " & i.ToString & " (covariance analysis)", False, 0, 0)
            myBeforeCalibrationMeasurementsPlotR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", _
                "Before Calibration Measurement " & i.ToString & " (covariance analysis)", False, 0, 0)
            myBeforeCalibrationMeasurementsPlot_MC(i) = New Plot("Frequency (GHz)", "Transmission (dB)", _
                "Before Calibration Measurement " & i.ToString & " (Monte-Carlo analysis)", False, 0, 0)
            myBeforeCalibrationMeasurementsPlot_MCR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", _
                "Before Calibration Measurement " & i.ToString & " (Monte-Carlo analysis)", False, 0, 0)
        Next

        ' Uses the same sizing rule as the before-calibration arrays, driven by the
        ' after-calibration model count.
        ReDim myAfterCalibrationModelsPlot(myAfterCalibrationModels.Count - 1), myAfterCalibrationModelsPlotR(myAfterCalibrationModels.Count - 1), _
            myAfterCalibrationModelsPlot_MC(myAfterCalibrationModels.Count - 1), myAfterCalibrationModelsPlot_MCR(myAfterCalibrationModels.Count - 1), _
            myAfterCalibrationMeasurementsPlot(myAfterCalibrationModels.Count - 1), myAfterCalibrationMeasurementsPlotR(myAfterCalibrationModels.Count - 1), _
            myAfterCalibrationMeasurementsPlot_MC(myAfterCalibrationModels.Count - 1), myAfterCalibrationMeasurementsPlot_MCR(myAfterCalibrationModels.Count - 1)

        ' Builds the same eight titles per index as the before-calibration loop, with "After" in
        ' place of "Before".
        For i As Integer = 0 To myAfterCalibrationModels.Count - 1
            myAfterCalibrationModelsPlot(i) = New Plot("Frequency (GHz)", "Transmission (dB)", _
                "After Calibration Definition " & i.ToString & " (covariance analysis)", False, 0, 0)
            myAfterCalibrationModelsPlotR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", _
                "After Calibration Definition " & i.ToString & " (covariance analysis)", False, 0, 0)
            myAfterCalibrationModelsPlot_MC(i) = New Plot("Frequency (GHz)", "Transmission (dB)", _
                "After Calibration Definition " & i.ToString & " (Monte-Carlo analysis)", False, 0, 0)
            myAfterCalibrationModelsPlot_MCR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", _
                "After Calibration Definition " & i.ToString & " (Monte-Carlo analysis)", False, 0, 0)
            myAfterCalibrationMeasurementsPlot(i) = New Plot("Frequency (GHz)", "Transmission (dB)", _
                "After Calibration Measurement " & i.ToString & " (covariance analysis)", False, 0, 0)
            myAfterCalibrationMeasurementsPlotR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", _
                "After Calibration Measurement " & i.ToString & " (covariance analysis)", False, 0, 0)
            myAfterCalibrationMeasurementsPlot_MC(i) = New Plot("Frequency (GHz)", "Transmission (dB)", _
                "After Calibration Measurement " & i.ToString & " (Monte-Carlo analysis)", False, 0, 0)
            myAfterCalibrationMeasurementsPlot_MCR(i) = New Plot("Frequency (GHz)", "Reflection (dB)", _
                    "After Calibration Measurement " & i.ToString & " (Monte-Carlo analysis)", False, 0, 0)
        Next

    End Sub

    ''' <summary>
    ''' Verbose only controls display; the directories are created and every plot is saved either
    ''' way. Covariance plots go under MechanismList1's save directory and Monte-Carlo plots under
    ''' MechanismList2's, so the two lists may point at different folders. For example, 3 before and
    ''' 2 after definitions give 16 port plots plus 24 plus 16, which is 56 PNG files split evenly
    ''' between the two folders.
    ''' </summary>
    Public Sub WrapUpPlots(ByVal Verbose As Boolean, ByVal MechanismList1 As MechanismList, ByVal MechanismList2 As MechanismList)
        ' Shows every plot, including any that never received a curve, such as the Monte-Carlo set
        ' when only covariance runs were plotted.
        If Verbose Then
            For i As Integer = 0 To 3
                myPortModelsPlot(i).Show()
                myPortModelsPlotR(i).Show()
                myPortModelsPlot_MC(i).Show()
                myPortModelsPlot_MCR(i).Show()
            Next
            For i As Integer = 0 To myBeforeCalibrationModels.Count - 1
                myBeforeCalibrationModelsPlot(i).Show()
                myBeforeCalibrationModelsPlotR(i).Show()
                myBeforeCalibrationModelsPlot_MC(i).Show()
                myBeforeCalibrationModelsPlot_MCR(i).Show()
                myBeforeCalibrationMeasurementsPlot(i).Show()
                myBeforeCalibrationMeasurementsPlotR(i).Show()
                myBeforeCalibrationMeasurementsPlot_MC(i).Show()
                myBeforeCalibrationMeasurementsPlot_MCR(i).Show()
            Next
            For i As Integer = 0 To myAfterCalibrationModels.Count - 1
                myAfterCalibrationModelsPlot(i).Show()
                myAfterCalibrationModelsPlotR(i).Show()
                myAfterCalibrationModelsPlot_MC(i).Show()
                myAfterCalibrationModelsPlot_MCR(i).Show()
                myAfterCalibrationMeasurementsPlot(i).Show()
                myAfterCalibrationMeasurementsPlotR(i).Show()
                myAfterCalibrationMeasurementsPlot_MC(i).Show()
                myAfterCalibrationMeasurementsPlot_MCR(i).Show()
            Next
        End If
        ' The InputParameterPlots subfolder is checked and created for each list separately,
        ' because the SaveToFile calls below write into both.
        If Not My.Computer.FileSystem.DirectoryExists(MechanismList1.SaveDirectory & "\" & "InputParameterPlots") Then My.Computer.FileSystem.CreateDirectory(MechanismList1.SaveDirectory & "\" & "InputParameterPlots")
        If Not My.Computer.FileSystem.DirectoryExists(MechanismList2.SaveDirectory & "\" & "InputParameterPlots") Then My.Computer.FileSystem.CreateDirectory(MechanismList2.SaveDirectory & "\" & "InputParameterPlots")
        Dim portmodeltitle() As String = {"Test Port 1", "DUT Port 1", "Test Port 2", "DUT Port 2"}

        For i As Integer = 0 To 3
            ' Port plot files are named by title: "Test Port 1.png" and "Test Port 1 R.png" go to
            ' MechanismList1's folder, and "Test Port 1 MC.png" and "Test Port 1 MCR.png" go to
            ' MechanismList2's.
            myPortModelsPlot(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & portmodeltitle(i) & ".png")
            myPortModelsPlotR(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & portmodeltitle(i) & " R.png")
            myPortModelsPlot_MC(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & portmodeltitle(i) & " MC.png")
            myPortModelsPlot_MCR(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & portmodeltitle(i) & " MCR.png")
        Next i

        For i As Integer = 0 To myBeforeCalibrationModels.Count - 1
            ' Calibration plot files use a fixed prefix plus the zero-based index, such as
            ' BeforeCalibrationModelsPlotR0.png. The measurement plots reuse index i from the
            ' model count, which matches how the constructor sized them.
            myBeforeCalibrationModelsPlot(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & "BeforeCalibrationModelsPlot" & i.ToString & ".png")
            myBeforeCalibrationModelsPlotR(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & "BeforeCalibrationModelsPlotR" & i.ToString & ".png")
            myBeforeCalibrationModelsPlot_MC(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & "BeforeCalibrationModelsPlot_MC" & i.ToString & ".png")
            myBeforeCalibrationModelsPlot_MCR(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & "BeforeCalibrationModelsPlot_MCR" & i.ToString & ".png")
            myBeforeCalibrationMeasurementsPlot(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & "BeforeCalibrationMeasurementsPlot" & i.ToString & ".png")
            myBeforeCalibrationMeasurementsPlotR(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & "BeforeCalibrationMeasurementsPlotR" & i.ToString & ".png")
            myBeforeCalibrationMeasurementsPlot_MC(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & "BeforeCalibrationMeasurementsPlot_MC" & i.ToString & ".png")
            myBeforeCalibrationMeasurementsPlot_MCR(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & "BeforeCalibrationMeasurementsPlot_MCR" & i.ToString & ".png")
        Next

        For i As Integer = 0 To myAfterCalibrationModels.Count - 1
            ' Follows the same pattern for the after-calibration plots, with covariance files in
            ' MechanismList1's folder and Monte-Carlo files in MechanismList2's.
            myAfterCalibrationModelsPlot(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & "AfterCalibrationModelsPlot" & i.ToString & ".png")
            myAfterCalibrationModelsPlotR(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & "AfterCalibrationModelsPlotR" & i.ToString & ".png")
            myAfterCalibrationModelsPlot_MC(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & "AfterCalibrationModelsPlot_MC" & i.ToString & ".png")
            myAfterCalibrationModelsPlot_MCR(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & "AfterCalibrationModelsPlot_MCR" & i.ToString & ".png")
            myAfterCalibrationMeasurementsPlot(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & "AfterCalibrationMeasurementsPlot" & i.ToString & ".png")
            myAfterCalibrationMeasurementsPlotR(i).SaveToFile(MechanismList1.SaveDirectory & "\" & "InputParameterPlots\" & "AfterCalibrationMeasurementsPlotR" & i.ToString & ".png")
            myAfterCalibrationMeasurementsPlot_MC(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & "AfterCalibrationMeasurementsPlot_MC" & i.ToString & ".png")
            myAfterCalibrationMeasurementsPlot_MCR(i).SaveToFile(MechanismList2.SaveDirectory & "\" & "InputParameterPlots\" & "AfterCalibrationMeasurementsPlot_MCR" & i.ToString & ".png")
        Next

    End Sub

    ''' <summary>
    ''' Adds one curve per plot for a single simulation, labelled "Simulation n" where n is
    ''' SimulationCount. MechanismList1 supplies both the frequency grid and the choice between the
    ''' Monte-Carlo and covariance plot sets. Only one of the two sets is written per call.
    ''' </summary>
    Public Sub PlotInputs(ByVal SimulationCount As Integer, ByVal MechanismList1 As MechanismList)
        Dim portmodeltitle() As String = {"Test Port 1", "DUT Port 1", "Test Port 2", "DUT Port 2"}
        ' The x-axis is a one-column copy of the frequency list, reused for every curve added in
        ' this call.
        Dim frequency As New RealMatrix(MechanismList1.FrequencyList.NRows, 1, "")

        frequency.Fill(MechanismList1.FrequencyList)

        For i As Integer = 0 To 3
            ' The nine-column ".s2p" layout uses 1-based column numbers. Column 1 holds frequency,
            ' columns 2 and 3 hold the real and imaginary parts of the first parameter, and
            ' columns 4 and 5 hold those of the second; in Touchstone order these are S11 and S21.
            ' getSParams replaces this matrix with its own result.
            Dim sparams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sparams.Vector(1) = MechanismList1.FrequencyList
            sparams = myPortModels(i).getSParams(MechanismList1)
            Dim sdata As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim ndata As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            ' Columns 2 and 3 are combined as re + j*im and converted to dB for the reflection
            ' plot, and columns 4 and 5 are handled the same way for the transmission plot. ndata
            ' feeds the R plots and sdata feeds the transmission plots.
            ndata = dB(sparams.Vector(2) + toComplex(0, 1) * sparams.Vector(3))
            sdata = dB(sparams.Vector(4) + toComplex(0, 1) * sparams.Vector(5))
            ' Monte-Carlo runs and covariance runs go to separate plot sets, so the same
            ' "Simulation n" label can appear in both.
            If MechanismList1.IsMonteCarloSimulation Then
                myPortModelsPlot_MC(i).AddCurve(frequency, sdata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myPortModelsPlot_MCR(i).AddCurve(frequency, ndata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
            Else
                myPortModelsPlot(i).AddCurve(frequency, sdata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myPortModelsPlotR(i).AddCurve(frequency, ndata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
            End If
        Next i

        ' Before-calibration definitions and measurements share index i, so
        ' myBeforeCalibrationMeasurements must hold at least as many entries as
        ' myBeforeCalibrationModels for this loop to stay in range.
        For i As Integer = 0 To myBeforeCalibrationModels.Count - 1

            Dim sparams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sparams = myBeforeCalibrationModels(i).getSParams(MechanismList1)
            Dim sdata As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim ndata As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            ndata = dB(sparams.Vector(2) + toComplex(0, 1) * sparams.Vector(3))
            sdata = dB(sparams.Vector(4) + toComplex(0, 1) * sparams.Vector(5))

            Dim sparams2 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            ' The measurement object is read with the same mechanism list, so its rows line up
            ' with the shared frequency vector.
            sparams2 = myBeforeCalibrationMeasurements(i).getSParams(MechanismList1)
            Dim sdata2 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim ndata2 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            ndata2 = dB(sparams2.Vector(2) + toComplex(0, 1) * sparams2.Vector(3))
            ' Only a result with more than five columns carries a second parameter. A one-port
            ' result with, for example, three columns (frequency, re, im) leaves sdata2 as the
            ' matrix constructed above, and that matrix is still added to the transmission plot
            ' below.
            If sparams2.NCols > 5 Then sdata2 = dB(sparams2.Vector(4) + toComplex(0, 1) * sparams2.Vector(5))

            ' The order inside each branch matters only for matching arrays: model curves go to
            ' the definition plots and measurement curves to the measurement plots at the same
            ' index i.
            If MechanismList1.IsMonteCarloSimulation Then
                myBeforeCalibrationModelsPlot_MC(i).AddCurve(frequency, sdata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myBeforeCalibrationModelsPlot_MCR(i).AddCurve(frequency, ndata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myBeforeCalibrationMeasurementsPlot_MC(i).AddCurve(frequency, sdata2, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myBeforeCalibrationMeasurementsPlot_MCR(i).AddCurve(frequency, ndata2, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
            Else
                myBeforeCalibrationModelsPlot(i).AddCurve(frequency, sdata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myBeforeCalibrationModelsPlotR(i).AddCurve(frequency, ndata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myBeforeCalibrationMeasurementsPlot(i).AddCurve(frequency, sdata2, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myBeforeCalibrationMeasurementsPlotR(i).AddCurve(frequency, ndata2, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
            End If
        Next

        ' Mirrors the before-calibration loop for the after-calibration inputs, with the same
        ' column layout, the same index pairing and the same one-port rule for measurements.
        For i As Integer = 0 To myAfterCalibrationModels.Count - 1

            Dim sparams As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sparams = myAfterCalibrationModels(i).getSParams(MechanismList1)
            Dim sdata As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim ndata As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            ndata = dB(sparams.Vector(2) + toComplex(0, 1) * sparams.Vector(3))
            sdata = dB(sparams.Vector(4) + toComplex(0, 1) * sparams.Vector(5))

            Dim sparams2 As New RealMatrix(MechanismList1.FrequencyList.NRows, 9, ".s2p")
            sparams2 = myAfterCalibrationMeasurements(i).getSParams(MechanismList1)
            Dim sdata2 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            Dim ndata2 As New ComplexMatrix(MechanismList1.FrequencyList.NRows, 1)
            ndata2 = dB(sparams2.Vector(2) + toComplex(0, 1) * sparams2.Vector(3))
            ' A measurement result with five or fewer columns again leaves sdata2 as the freshly
            ' constructed matrix.
            If sparams2.NCols > 5 Then sdata2 = dB(sparams2.Vector(4) + toComplex(0, 1) * sparams2.Vector(5))

            ' As in the loops above, MechanismList1.IsMonteCarloSimulation alone decides which
            ' plot set receives this simulation's curves.
            If MechanismList1.IsMonteCarloSimulation Then
                myAfterCalibrationModelsPlot_MC(i).AddCurve(frequency, sdata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myAfterCalibrationModelsPlot_MCR(i).AddCurve(frequency, ndata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myAfterCalibrationMeasurementsPlot_MC(i).AddCurve(frequency, sdata2, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myAfterCalibrationMeasurementsPlot_MCR(i).AddCurve(frequency, ndata2, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
            Else
                myAfterCalibrationModelsPlot(i).AddCurve(frequency, sdata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myAfterCalibrationModelsPlotR(i).AddCurve(frequency, ndata, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myAfterCalibrationMeasurementsPlot(i).AddCurve(frequency, sdata2, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
                myAfterCalibrationMeasurementsPlotR(i).AddCurve(frequency, ndata2, "Simulation " & SimulationCount.ToString, -1, -1, False, True)
            End If
        Next
    End Sub

End Class
