' Draws and maintains the form's ZedGraph plot, keeps Smith charts on equal axis scales, and saves
' the plotted curves to a text file. InitializeGraphFP resets the pane before each plot and sets
' SmithChartPlot to False and IFreq to 1, which the later handlers read. The resize and zoom
' handlers both call myPlotEqualizeAxes, which only acts while SmithChartPlot is True.
' SaveDataToDisk reads the points back out of the pane's curve list, so the file holds exactly
' what is drawn. While saving, SuspendChangeHandler stays True so that a SmithFrequency change
' does not trigger a redraw.
Imports Complex_Number_Class
Imports Complex_Number_Class.modComplexFunctions
Imports alglib

Imports System.Math
Imports System.IO
Imports System.Array
Imports ZedGraph

Partial Public Class Measurement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears every curve and graph object, returns both axes to autoscale, and sets inward ticks,
    ''' no zero lines and a borderless legend at top right; ShowSymbols is only stored in
    ''' _ShowSymbols here. An XMax or XStep of 0 means "not given", so neither can be set to exactly
    ''' zero.
    ''' </summary>
    Private Sub InitializeGraphFP(Optional ByVal XLabel As String = "", Optional ByVal YLabel As String = "", Optional ByVal Title As String = "", Optional ByVal ShowSymbols As Boolean = False, Optional ByVal XMax As Double = 0, Optional ByVal XStep As Double = 0)
        NColors = -1
        SmithChartPlot = False      'Equal scales with Smith Charts
        IFreq = 1                   'Frequency index for Smith charts
        ' Selections below index 10 disable the Smith frequency selector; nothing here enables it
        ' again.
        If SelectCurvesComboBox.SelectedIndex < 10 Then SmithFrequency.Enabled = False

        ZedGraphControl1.Invalidate()
        With ZedGraphControl1
            With .GraphPane
                'Clear icons off from the plot
                .CurveList.Clear()
                .GraphObjList.Clear()

                .YAxis.Scale.MaxAuto = True
                .YAxis.Scale.MinAuto = True
                .XAxis.Scale.MaxAuto = True
                .XAxis.Scale.MinAuto = True

                .Title.Text = Title
                .XAxis.Title.Text = XLabel
                .YAxis.Title.Text = YLabel

                _ShowSymbols = ShowSymbols

                .YAxis.MajorTic.IsOpposite = False

                .YAxis.MinorTic.IsOpposite = False

                .XAxis.MajorTic.IsOpposite = False
                .XAxis.MinorTic.IsOpposite = False

                .YAxis.MajorGrid.IsZeroLine = False
                .XAxis.MajorGrid.IsZeroLine = False

                .XAxis.MajorTic.IsOutside = False
                .XAxis.MinorTic.IsOutside = False

                .YAxis.MajorTic.IsOutside = False
                .YAxis.MinorTic.IsOutside = False

                .YAxis.Scale.Align = AlignP.Inside
                .Legend.Position = LegendPos.InsideTopRight
                .Legend.Fill = New Fill
                .Legend.Border = New Border(False, Color.AliceBlue, 0.0#)

                If XMax <> 0 Then .XAxis.Scale.Max = XMax
                If XStep <> 0 Then .XAxis.Scale.MajorStep = XStep
                ' With no grace, the x axis ends exactly at the data maximum or at XMax instead of
                ' adding a margin.
                .XAxis.Scale.MaxGrace = 0.0#

                .XAxis.IsVisible = True
                .YAxis.IsVisible = True
                .Chart.Border.IsVisible = True

                ZedGraphControl1.IsShowHScrollBar = True
                ZedGraphControl1.IsShowVScrollBar = True
                ZedGraphControl1.IsAutoScrollRange = True
            End With
        End With
    End Sub
    ''' <summary>
    ''' A resize changes the number of pixels per unit, so the Smith chart axes must be equalized
    ''' again.
    ''' </summary>
    Private Sub myPlotResize(ByVal sender As Object, ByVal e As EventArgs) Handles ZedGraphControl1.Resize
        myPlotEqualizeAxes(CType(sender, ZedGraph.ZedGraphControl))
    End Sub

    ''' <summary>
    ''' Zooming changes the axis ranges, so the y range is recomputed from the new x range.
    ''' </summary>
    Private Sub MyPlotZoom(ByVal sender As ZedGraph.ZedGraphControl, ByVal oldState As ZedGraph.ZoomState, ByVal newState As ZedGraph.ZoomState) Handles ZedGraphControl1.ZoomEvent
        myPlotEqualizeAxes(sender)
    End Sub

    ''' <summary>
    ''' Keeps the x range and recenters the y range so that its span equals the x span times
    ''' height/width, giving both axes the same length per unit. Example: a control 400 wide and 300
    ''' high gives 0.75; with x from -1 to 1 (DeltaX 2) and a y center of 0.1, y becomes -0.65 to
    ''' 0.85.
    ''' </summary>
    Private Sub myPlotEqualizeAxes(ByVal sender As ZedGraph.ZedGraphControl)
        If SmithChartPlot Then
            With sender
                With .GraphPane
                    Dim yTmpMin, yTmpMax, yTmpCenter, xTmpMin, xTmpMax As Double
                    Dim aspectRatio As Double
                    With sender.Size
                        aspectRatio = .Height / .Width
                    End With
                    yTmpMax = .YAxis.Scale.Max
                    yTmpMin = .YAxis.Scale.Min
                    xTmpMax = .XAxis.Scale.Max
                    xTmpMin = .XAxis.Scale.Min
                    Dim DeltaX As Double = xTmpMax - xTmpMin
                    yTmpCenter = (yTmpMax + yTmpMin) / 2
                    yTmpMax = yTmpCenter + aspectRatio * DeltaX / 2
                    yTmpMin = yTmpCenter - aspectRatio * DeltaX / 2
                    .YAxis.Scale.Max = yTmpMax
                    .YAxis.Scale.Min = yTmpMin
                End With
            End With
        End If
    End Sub

    Private Sub SaveToDisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToDisk.Click
        If SmithChartPlot Then
            MsgBox("No file save capability for Smith charts.", MsgBoxStyle.Exclamation, "Corrected Measurement")
            Exit Sub
        End If
        ' The flag is cleared after the first save at selection 9, so the hint shows only once
        ' while the flag stays False.
        If FirstSaveIndividualIndices And SelectCurvesComboBox.SelectedIndex = 9 Then
            FirstSaveIndividualIndices = False
            MsgBox("Hint: Plot deviations vs labels in Excel to view. Open text file in Excel and set delimiters to both tabs and commas.", MsgBoxStyle.Information, "Microwave Uncertainty Framework")
        End If
        SaveFileDialog1.Title = "Select file for data save."
        SaveFileDialog1.Filter = ".txt|*.txt"
        If SaveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            Call SaveDataToDisk(SaveFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Writes the pane's curves through Write in one of two layouts, selected by
    ''' SelectCurvesComboBox. Any exception from Write still reaches the Finally block, which clears
    ''' SuspendChangeHandler.
    ''' </summary>
    Public Sub SaveDataToDisk(ByVal FileName As String)
        SuspendChangeHandler = True
        Try
        Dim Comments As String()
        Dim X As RealMatrix

        With ZedGraphControl1
            Dim Nvars As Integer
            With .GraphPane
                If .CurveList.Count <= 0 Then
                    MsgBox("No curves on the graph!", MsgBoxStyle.Exclamation, "Corrected Measurement")
                    SuspendChangeHandler = False
                    Exit Sub
                End If
                ' Every selection except 11 uses one header line made of the comment indicator,
                ' the first four characters of X_Axis_Label and the label of each curve, separated
                ' by commas.
                If SelectCurvesComboBox.SelectedIndex <> 11 Then
                    ReDim Comments(0)
                    Comments(0) = CommentIndicatorText.Text & Strings.Left(X_Axis_Label, 4).Trim
                    Dim LineItem As LineItem
                    For i = 1 To .CurveList.Count
                        LineItem = CType(.CurveList.Item(i - 1), LineItem)
                        Comments(0) &= ", " & LineItem.Label.Text
                        ' Nvars ends as the last curve's point count, and x values come only from
                        ' the first curve. Every curve therefore needs at least that many points,
                        ' and the curves must share the first curve's x values.
                        Nvars = LineItem.NPts
                    Next
                    ' Column 1 holds x and column i+1 holds curve i's y, using 1-based matrix
                    ' indices. Example: 3 curves of 201 points give a 201 by 4 matrix.
                    X = New RealMatrix(Nvars, .CurveList.Count + 1, "")
                    Dim II As IPointList
                    For i = 1 To .CurveList.Count
                        II = .CurveList.Item(i - 1).Points
                        For j = 1 To Nvars
                            If i = 1 Then
                                X.Element(j, 1) = II.Item(j - 1).X
                            End If
                            X.Element(j, i + 1) = II.Item(j - 1).Y
                        Next
                    Next
                    Call Write(X, FileName, Comments)
                Else
                    ReDim Comments(1)
                    Comments(0) = CommentIndicatorText.Text & .Title.Text
                    Dim LineItem As LineItem = CType(.CurveList.Item(0), LineItem)
                    Comments(1) = CommentIndicatorText.Text & .XAxis.Title.Text & ", " & LineItem.Label.Text
                    Nvars = LineItem.NPts
                    X = New RealMatrix(Nvars, 2, "")
                    Dim II As IPointList
                    II = .CurveList.Item(0).Points
                    For j = 1 To Nvars
                        X.Element(j, 1) = II.Item(j - 1).X
                        X.Element(j, 2) = II.Item(j - 1).Y
                    Next
                    Call Write(X, FileName, Comments)
                End If
            End With
        End With
        Finally
            SuspendChangeHandler = False
        End Try
    End Sub

    Private Sub SmithFrequency_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmithFrequency.SelectedIndexChanged
        ' Ignores selector changes made while a save is running.
        If SuspendChangeHandler Then Exit Sub
        ' The list index is 0-based and IFreq is 1-based, so the first entry gives IFreq 1, the
        ' same value InitializeGraphFP sets.
        IFreq = SmithFrequency.SelectedIndex + 1
        UpdatePlot(False)
    End Sub

    Private Sub SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem.Click
        ' Cancel aborts; only OK goes on to replace the Monte-Carlo simulations.
        If MsgBox("This option destroys Monte-Carlo simulations in the measurement and replaces them with a new set of Monte-Carlo simulations based on the sensitivity analysis." & vbNewLine & "This process should only be used when no Monte-Carlo simulations are available. Important information on the distribution and nonlinearity are lost.", MsgBoxStyle.OkCancel, "Generate Monte-Carlo results from sensitivity analysis") = MsgBoxResult.Cancel Then Exit Sub
        Call CreateMonteCarloSimulations()
    End Sub

    Private Sub HistogramBins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HistogramBins.Click
        ' Redraws only for numeric text above 2 while selection 11 is shown: "2" does nothing and
        ' "3" redraws.
        If IsNumericInternational(HistogramBins.Text) Then
            If ValInternational(HistogramBins.Text) > 2 And SelectCurvesComboBox.SelectedIndex = 11 Then
                UpdatePlot(False)
            End If
        End If
    End Sub

    Private Sub CreatedByFirstFileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreatedByFirstFileName.DoubleClick, CreatedByFirstFileName.Click, CreatedByUpdatedFileName.DoubleClick, CreatedByUpdatedFileName.Click, CreatedFromFirstFileName.DoubleClick, CreatedFromFirstFileName.Click, CreatedFromUpdatedFileName.DoubleClick, CreatedFromUpdatedFileName.Click
        ' The sender is late-bound, so this handler works for any of the eight label events it
        ' handles; an existing path is opened with the program associated with its file type.
        If My.Computer.FileSystem.FileExists(CStr(sender.Text)) Then
            Process.Start(sender.Text)
        Else
            MsgBox("Could not find the file " & sender.text & "!", MsgBoxStyle.Exclamation, "Corrected Measurement")
        End If

    End Sub

    ''' <summary>
    ''' Runs on every text change despite its name. It clears the S-parameter selection and then
    ''' replots and refills the combo box only when AllOKToSave passes.
    ''' </summary>
    Private Sub MDIFBlockIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MDIFBlockIndex.TextChanged
        SParamSelectComboBox.SelectedIndex = -1
        If AllOKToSave() Then
            UpdatePlot(True)
            UpdateComboBox()
        End If
        ' Lets pending UI messages run so that the redraw appears immediately.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Responds to a double-click only, not to a single click.
    ''' </summary>
    Private Sub RunPCAAnalysisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunPCAAnalysisToolStripMenuItem.DoubleClick
        Call PrincipalComponentAnalysis()
    End Sub

    Private Sub Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem.DoubleClick, Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem.Click
        Call KeysightErrorFormat()
    End Sub

    ''' <summary>
    ''' Runs on a single click despite the menu text, adding the name currently in NewConditionName.
    ''' </summary>
    Private Sub DoubleclickToAddConditionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoubleclickToAddConditionToolStripMenuItem.Click
        flvMeasurementConditions.AddSingleName(NewConditionName.Text)
    End Sub

    ''' <summary>
    ''' Also runs on a single click, and removes every condition item at once.
    ''' </summary>
    Private Sub DoubleclickToClearConditionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoubleclickToClearConditionsToolStripMenuItem.Click
        flvMeasurementConditions.Items.Clear()
    End Sub

End Class
