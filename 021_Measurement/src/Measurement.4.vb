' Extends the measurement form with routines that derive uncertainty data from two sources: the
' nominal measurement in the first row of flvMeasSParams, and the files listed in
' flvPerturbedSParams. It can produce a tab-separated covariance file, principal-component files
' and Monte Carlo sample files, and it also handles plot export and layout. Each analysis routine
' reads the nominal matrix first and treats column 1 as frequency and the later columns as real
' and imaginary S-parameter values. It then works with the deviations of each perturbed file from
' that nominal. PCA and Monte Carlo results go into subfolders beside the nominal file and are
' loaded back into the form's lists, after which UpdateComboBox and AllOKToSave refresh the form.
' Layout is recomputed from the client area and splitter position when the form resizes or the
' splitter moves, unless SuspendChangeHandler is set.
Partial Public Class Measurement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes a tab-separated standard definition file: a port and reference-impedance header, a
    ''' column-name row, then one row per frequency holding the nominal S-parameter columns followed
    ''' by the full covariance matrix built from the perturbed files.
    ''' </summary>
    Public Sub KeysightErrorFormat()
        ' Needs at least two perturbed files; with zero or one it returns without writing
        ' anything.
        If flvPerturbedSParams.Items.Count <= 1 Then Exit Sub
        Dim FN0 As String = flvMeasSParams.Items(0).SubItems(1).Text

        Dim TempMatrix0 As New Complex_Number_Class.RealMatrix(1, 1, "")
        TempMatrix0.Read(flvMeasSParams.Items(0).SubItems(1).Text, Nothing)

        Dim MyDataType As String = TempMatrix0.DataType
        Dim Ports_NCols As Integer = 0

        ' Ports_NCols counts real-valued S-parameter columns: a two-port has 4 complex terms, so 8
        ' columns; a one-port has 1 complex term, so 2. Other data types are refused before any
        ' dialog is shown.
        Select Case MyDataType
            Case ".s2p"
                Ports_NCols = 2 * 2 * 2
            Case ".s1p"
                Ports_NCols = 2 * 1 * 1
            Case Else
                MsgBox("Can only create Keysight standard definition files for .s2p and .s1p files", MsgBoxStyle.Exclamation, "Measurement:KeysightErrorFormat")
                Exit Sub
        End Select

        Me.SaveFileDialog1.Title = "Select location for Keysight standard definition files"
        Me.SaveFileDialog1.Filter = "sdatcv|*.sdatcv"
        Me.SaveFileDialog1.OverwritePrompt = True

        If Me.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim TempStr As String = ""

        Select Case MyDataType
            Case ".s2p"
                ' The first write passes False to start a fresh file, replacing any earlier
                ' content; every later write appends. Each port gets a 50 + j0 reference
                ' impedance.
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "SDATCV" & Chr(13) & Chr(10), False)
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "Ports" & Chr(13) & Chr(10), True)
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "1" & Chr(9) & "2" & Chr(13) & Chr(10), True)
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "Zr[1]re" & Chr(9) & "Zr[1]im" & Chr(9) & "Zr[2]re" & Chr(9) & "Zr[2]im" & Chr(13) & Chr(10), True)
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "50.0" & Chr(9) & "0.0" & Chr(9) & "50.0" & Chr(9) & "0.0" & Chr(13) & Chr(10), True)

                TempStr = "Freq" & Chr(9) & "S[1,1]re" & Chr(9) & "S[1,1]im" & Chr(9) & "S[2,1]re" & Chr(9) & "S[2,1]im" & Chr(9) & "S[1,2]re" & Chr(9) & "S[1,2]im" & Chr(9) & "S[2,2]re" & Chr(9) & "S[2,2]im"
            Case ".s1p"
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "SDATCV" & Chr(13) & Chr(10), False)
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "Ports" & Chr(13) & Chr(10), True)
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "1" & Chr(13) & Chr(10), True)
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "Zr[1]re" & Chr(9) & "Zr[1]im" & Chr(13) & Chr(10), True)
                My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, "50.0" & Chr(9) & "0.0" & Chr(13) & Chr(10), True)
                TempStr = "Freq" & Chr(9) & "S[1,1]re" & Chr(9) & "S[1,1]im"
        End Select

        Dim frequency_index As Integer
        ' Adds one CV[k,i] name per covariance entry with k varying fastest, so a two-port gets 8
        ' × 8 = 64 names and a one-port 4; the data rows below emit the matrix in the same order.
        For i = 1 To Ports_NCols
            For k = 1 To Ports_NCols
                TempStr = TempStr & Chr(9) & "CV[" & k.ToString & "," & i.ToString & "]"
            Next
        Next
        My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, TempStr & Chr(13) & Chr(10), True)

        Dim Imax_cal_files As Integer = flvPerturbedSParams.Items.Count 'number of perturbed calibration data (S-parameters) files provided by the user
        ' Indexed 1 to Imax_cal_files to match list positions; slot 0 stays empty here.
        Dim TempMatrixArray(Imax_cal_files) As Complex_Number_Class.RealMatrix

        'Load up the perturbed S-parameters
        For i = 1 To Imax_cal_files
            ' List item i - 1 supplies file i, since list items count from 0.
            ReadS(TempMatrixArray(i), flvPerturbedSParams.Items(i - 1).SubItems(1))
        Next

        ' One output row per row of the nominal matrix; row n of every perturbed file is paired
        ' with row n of the nominal file.
        For frequency_index = 1 To TempMatrix0.NRows
            ' Column i holds the deviation of perturbed file i from nominal at this frequency; j +
            ' 1 skips the frequency in column 1.
            Dim TempMatrix1 = New Complex_Number_Class.RealMatrix(Ports_NCols, Imax_cal_files, "")
            For i = 1 To Imax_cal_files
                For j = 1 To Ports_NCols
                    TempMatrix1.Element(j, i) = TempMatrixArray(i).Element(frequency_index, j + 1) - TempMatrix0.Element(frequency_index, j + 1)
                Next
            Next
            Dim TempMatrix2 = New Complex_Number_Class.RealMatrix(Ports_NCols, Ports_NCols, "")
            ' Multiplying the deviations by their transpose sums the outer products over all
            ' perturbed files: with 3 files and a two-port, an 8 × 3 matrix times a 3 × 8 matrix
            ' gives the 8 × 8 covariance at this frequency, with no averaging divisor.
            TempMatrix2 = TempMatrix1 * Complex_Number_Class.modComplexFunctions.Transpose(TempMatrix1)

            ' Column 1 is scaled by 10^9 on output; the S-parameter values are written unscaled.
            TempStr = (TempMatrix0.Element(frequency_index, 1) * 10 ^ 9).ToString
            For j = 1 To Ports_NCols
                TempStr = TempStr & Chr(9) & TempMatrix0.Element(frequency_index, j + 1).ToString 'And multiply by 10^9 for frequency above
            Next

            ' j runs fastest, matching the CV[k,i] header order, so entry (j, i) lands under
            ' CV[j,i].
            For i = 1 To Ports_NCols
                For j = 1 To Ports_NCols
                    TempStr = TempStr & Chr(9) & TempMatrix2.Element(j, i).ToString
                Next
            Next
            My.Computer.FileSystem.WriteAllText(Me.SaveFileDialog1.FileName, TempStr & Chr(13) & Chr(10), True)
        Next
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Replaces the perturbed list with principal components computed from the nominal measurement
    ''' and the current perturbed files, writing each component as a file in a PCA_analysis folder
    ''' beside the nominal file.
    ''' </summary>
    Public Sub PrincipalComponentAnalysis()

        Dim Imax_cal_files As Integer = flvPerturbedSParams.Items.Count 'number of perturbed calibration data (S-parameters) files provided by the user
        ' Nothing to analyse without perturbed files; the folder is not created in that case.
        If Imax_cal_files < 1 Then Exit Sub
        Dim PerturbedSparams(Imax_cal_files) As Complex_Number_Class.RealMatrix

        Dim FN0 As String = flvMeasSParams.Items(0).SubItems(1).Text
        Dim PCADir As String = System.IO.Path.GetDirectoryName(FN0) & "\PCA_analysis"
        If Not My.Computer.FileSystem.DirectoryExists(PCADir) Then
            My.Computer.FileSystem.CreateDirectory(PCADir)
        End If

        Dim TempMatrix0 As New Complex_Number_Class.RealMatrix(1, 1, "")
        TempMatrix0.Read(flvMeasSParams.Items(0).SubItems(1).Text, Nothing)

        ' Slot 0 carries the nominal matrix and slots 1 to Imax_cal_files the perturbed ones, so
        ' the whole set goes to PCA in one call.
        PerturbedSparams(0) = TempMatrix0

        'Load up the perturbed S-parameters
        For i = 1 To Imax_cal_files
            Dim TempMatrix1 As Complex_Number_Class.RealMatrix
            TempMatrix1 = Nothing
            ReadS(TempMatrix1, flvPerturbedSParams.Items(i - 1).SubItems(1))
            PerturbedSparams(i) = TempMatrix1
        Next

        Dim PCAResults = CustomFormControls.AnalysisModule.PCA(PerturbedSparams, 1, True, True)
        ' Result 0 is never written; by default every remaining component is. A positive number in
        ' Num_PCA_Components can lower this limit but never raise it: with 6 results, an entry of
        ' 3 writes PCA_1 to PCA_3, while an entry of 10 still gives 5.
        Dim Max_PCA_ComponentsLimit As Integer = PCAResults.Length - 1
        If Complex_Number_Class.modComplexFunctions.IsNumericInternational(Me.Num_PCA_Components.Text) Then
            If Complex_Number_Class.modComplexFunctions.ValInternational(Me.Num_PCA_Components.Text) > 0 Then
                Max_PCA_ComponentsLimit = CInt(Math.Min(CDbl(Max_PCA_ComponentsLimit), Complex_Number_Class.modComplexFunctions.ValInternational(Me.Num_PCA_Components.Text)))
            End If
        End If
        ' Cleared only after every perturbed file has been read from this list and PCA has run.
        flvPerturbedSParams.ClearItems()

        For i = 1 To Max_PCA_ComponentsLimit
            ' Component files take the nominal data type as extension, so component 2 of a
            ' two-port nominal file becomes PCA_2.s2p.
            FN0 = PCADir & "\PCA_" & i.ToString & TempMatrix0.DataType
            PCAResults(i).Write(FN0, Nothing)
            flvPerturbedSParams.AddToList(FN0, "PCA_" & i.ToString, 0.0, -1, True) 'Label all the pert files as pert for now
        Next

        UpdateComboBox()
        AllOKToSave()

        AddNewImages()

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Synthesizes Monte Carlo versions of the nominal measurement by adding a random multiple of
    ''' each perturbed file's deviation from nominal, writing each sample to a MonteCarlo folder
    ''' beside the nominal file and listing it.
    ''' </summary>
    Public Sub CreateMonteCarloSimulations()
        If flvPerturbedSParams.Items.Count = 0 Then Exit Sub
        ' Old samples are removed from the list before any new ones are made.
        flvMonteCarloPerturbedSParams.ClearItems()
        Dim FN As String = flvMeasSParams.Items(0).SubItems(1).Text

        Dim MCDir As String = System.IO.Path.GetDirectoryName(FN) & "\MonteCarlo"
        If Not My.Computer.FileSystem.DirectoryExists(MCDir) Then
            My.Computer.FileSystem.CreateDirectory(MCDir)
        End If

        Dim TempMatrix0 As New Complex_Number_Class.RealMatrix(1, 1, "")
        TempMatrix0.Read(flvMeasSParams.Items(0).SubItems(1).Text, Nothing)
        Dim MyDataType As String = TempMatrix0.DataType

        Dim Imax_cal_files As Integer = flvPerturbedSParams.Items.Count 'number of perturbed calibration data (S-parameters) files provided by the user

        Dim MC_params(Imax_cal_files) As CustomFormControls.RandomNumbers.RndSet
        Dim PerturbedSparams(Imax_cal_files) As Complex_Number_Class.RealMatrix

        For i = 1 To Imax_cal_files
            FN = flvPerturbedSParams.Items(i - 1).SubItems(2).Text
            ' Each mechanism's random-number settings come from the third column of its
            ' perturbed-list row.
            MC_params(i) = New CustomFormControls.RandomNumbers.RndSet(FN, 4, 0.0)
            PerturbedSparams(i) = New Complex_Number_Class.RealMatrix(1, 1, "")
            ReadS(PerturbedSparams(i), flvPerturbedSParams.Items(i - 1).SubItems(1))
        Next

        ' 1000 samples unless NumberMCSims holds a number above 1; entries of 0 or 1 fall back to
        ' 1000.
        Dim Imax_MC As Integer = 1000

        If IsNumeric(NumberMCSims.Text) Then
            If CInt(Val(NumberMCSims.Text)) > 1 Then
                Imax_MC = CInt(Val(NumberMCSims.Text))
            End If
        End If

        ' iMC runs from 1 to Imax_MC, so the bar's value never exceeds this maximum.
        ToolStripProgressBar1.Maximum = Imax_MC

        For iMC = 1 To Imax_MC
            ToolStripProgressBar1.Value = iMC
            ToolStripStatusLabel1.Text = "Synthesizing " & iMC.ToString & " of " & Imax_MC.ToString & "."
            Application.DoEvents()

            Dim MonteCarloMatrix = New Complex_Number_Class.RealMatrix(TempMatrix0.NRows, TempMatrix0.NCols, "")
            ' Each sample starts as a fresh copy of the nominal data, so samples never build on
            ' one another.
            MonteCarloMatrix.Fill(TempMatrix0) ' fill with data
            For j = 1 To Imax_cal_files
                Dim RndValue As Double = MC_params(j).NewRandomNumber(0, 3.0, 3.0)
                ' Sample = nominal + Σ r_j (perturbed_j − nominal); for example, r = 0.5 for one
                ' mechanism moves every value halfway from nominal toward that perturbed file.
                MonteCarloMatrix = MonteCarloMatrix + RndValue * (PerturbedSparams(j) - TempMatrix0) 'Unperturbed s(j)
            Next

            ' Nominal data with an empty data type get the .complex extension.
            If MyDataType = "" Then
                FN = MCDir & "\V_MC" & iMC.ToString & ".complex"
            Else
                FN = MCDir & "\V_MC" & iMC.ToString & MyDataType
            End If
            ' The arithmetic above also acts on column 1, so the nominal frequencies are copied
            ' back before writing.
            MonteCarloMatrix.Vector(1) = TempMatrix0.Vector(1) ' Fix frequency
            MonteCarloMatrix.Write(FN, Nothing)
            flvMonteCarloPerturbedSParams.AddToList(FN, -1, True) ' -1 flags that it won't be frozen in Monte Carlo simulations
        Next

        ' Progress bar and status are reset once all samples are written.
        ToolStripProgressBar1.Value = 0
        ToolStripStatusLabel1.Text = "Done."
        Application.DoEvents()

        UpdateComboBox()
        AllOKToSave()

    End Sub

    ''' <summary>
    ''' Selects the plot given by the three combo-box indices and the confidence limit, saves it as
    ''' an image whose format follows the file extension, and writes the plotted data to a .txt file
    ''' of the same base name.
    ''' </summary>
    Sub SavePlotToDisk(ByVal FileName As String, _
                       ByVal SParamSelectComboBox_Index As Integer, _
                       ByVal PlotTypeComboBox_Index As Integer, _
                       ByVal SelectCurvesComboBox_Index As Integer, _
                       Optional ByVal ConfLimit As String = "95")

        ' mySuspendPlotting is held while the confidence limit and the selections change and is
        ' cleared before the single UpdatePlot(True) call, so the saved image reflects all four
        ' settings together.
        mySuspendPlotting = True
        Me.ConfidenceLimit.Text = ConfLimit
        Me.myConfidenceLimit = ConfLimit

        Me.SParamSelectComboBox.SelectedIndex = SParamSelectComboBox_Index
        Me.PlotTypeComboBox.SelectedIndex = PlotTypeComboBox_Index
        Me.SelectCurvesComboBox.SelectedIndex = SelectCurvesComboBox_Index
        mySuspendPlotting = False
        Me.UpdatePlot(True)

        Dim myPane As ZedGraph.GraphPane = Me.ZedGraphControl1.GraphPane

        'Determine the type of bitmap to use based on the extension.
        Using Img As System.Drawing.Image = myPane.GetImage()
        ' Extensions are compared in lower case; unknown ones, and a name with no extension, are
        ' saved as PNG.
        Select Case System.IO.Path.GetExtension(FileName).ToLower
            Case ".tif", ".tiff"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Tiff)
            Case ".emf"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Emf)
            Case ".wmf"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Wmf)
            Case ".bmp"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Bmp)
            Case ".gif"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Gif)
            Case ".jpg", ".jpeg"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            Case ".png"
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Png)
            Case Else
                Img.Save(FileName, System.Drawing.Imaging.ImageFormat.Png)
        End Select
        End Using
        ' For an image saved as plot.png, the data go to plot.txt in the same folder.
        Dim TxtFileName As String = System.IO.Path.GetDirectoryName(FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(FileName) & ".txt"
        SaveDataToDisk(TxtFileName)

    End Sub

    ''' <summary>
    ''' Reads and writes straight through to the MeasurementDocumentation text box, so the value is
    ''' whatever text the box currently holds.
    ''' </summary>
    Public Property Documentation As String
        Get
            Return Me.MeasurementDocumentation.Text
        End Get
        Set(ByVal value As String)
            Me.MeasurementDocumentation.Text = value
        End Set
    End Property
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        ' The help file is looked up in the application's startup folder and opened at topic ID
        ' 16.
        Dim helpFilePath As String = Application.StartupPath & "\PELSALIO Microwave Uncertainty Framework.chm"
        Help.ShowHelp(Me, helpFilePath, HelpNavigator.TopicId, "16")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    ''' <summary>
    ''' Handles both form resizing and splitter moves; while SuspendChangeHandler is set, the layout
    ''' is left alone.
    ''' </summary>
    Private Sub MainForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged, SplitContainer2.SplitterMoved
        If Not Me.SuspendChangeHandler Then
            Me.MainForm_SizeChanged1()
        End If

    End Sub

    ''' <summary>
    ''' Sizes the split container from the client area and fits the left-hand group boxes, panels
    ''' and documentation box to the splitter distance.
    ''' </summary>
    Private Sub MainForm_SizeChanged1()
        ' Pending messages are processed first, so the client rectangle and splitter distance read
        ' below reflect the latest change.
        My.Application.DoEvents()

        Dim r As Rectangle = Me.ClientRectangle
        Dim left As Integer = r.Left ' Usually zero
        Dim top As Integer = r.Top   ' Usually zero
        Dim w As Integer = r.Right - left
        Dim h As Integer = r.Bottom - top

        Dim Reset As Boolean = True

        ' Worked example: a 1000 × 700 client area with splitter distance 400 gives a container
        ' 992 wide and 630 tall, group boxes 394 wide, panels 388 and the documentation box 386.
        SplitContainer2.Width = CInt(w - 8)
        GroupBox1.Width = SplitContainer2.SplitterDistance - 6
        GroupBox2.Width = SplitContainer2.SplitterDistance - 6
        GroupBox3.Width = SplitContainer2.SplitterDistance - 6
        GroupBox4.Width = SplitContainer2.SplitterDistance - 6
        GroupBox5.Width = SplitContainer2.SplitterDistance - 6
        Panel3.Width = SplitContainer2.SplitterDistance - 12
        Panel2.Width = SplitContainer2.SplitterDistance - 12
        Panel1.Width = SplitContainer2.SplitterDistance - 12
        Panel4.Width = SplitContainer2.SplitterDistance - 12
        Me.MeasurementDocumentation.Width = SplitContainer2.SplitterDistance - 14

        SplitContainer2.Height = CInt(h - 70) ' Hardwired to leave room for the toolstripmenu
        GroupBox5.Height = SplitContainer2.Height - GroupBox5.Location.Y - 10 'Just leave 10 pixels at the bottom.

        ' Reset is always True here, so these controls are made visible on every layout pass.
        MeasurementName.Visible = Reset
        NPortsTextBox.Visible = Reset
        GroupBox2.Visible = Reset
        GroupBox1.Visible = Reset
        GroupBox3.Visible = Reset
        Label4.Visible = Reset

        My.Application.DoEvents()

    End Sub

    Private Sub PlotFillsFormToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PlotFillsFormToolStripMenuItem.CheckedChanged
        PlotFillsForm()
    End Sub

    ''' <summary>
    ''' SplitContainer2_SplitterDistance serves as a 1/0 flag mirroring the menu item's check state;
    ''' layout is recomputed afterwards unless SuspendChangeHandler is set.
    ''' </summary>
    Private Sub PlotFillsForm()
        If PlotFillsFormToolStripMenuItem.Checked Then
            SplitContainer2_SplitterDistance = 1
        Else
            SplitContainer2_SplitterDistance = 0
        End If
        ' The file lists give their room to the plot while the item is checked.
        SplitContainer2.Panel1Collapsed = (SplitContainer2_SplitterDistance = 1)
        If Not Me.SuspendChangeHandler Then
            Me.MainForm_SizeChanged1()
        End If
    End Sub

    Private Sub MeasurementName_TextChanged(sender As Object, e As System.EventArgs) Handles MeasurementName.TextChanged
        ' Replots only when AllOKToSave returns True.
        If AllOKToSave() Then
            UpdatePlot(True)
        End If
    End Sub

    ''' <summary>
    ''' Builds covariance inputs from several repeated measurement files. It writes their mean as
    ''' the measurement, lists the raw files as Monte Carlo samples, and writes each file's scaled
    ''' deviation from the mean as a perturbed file.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)

        OpenFileDialog1.Title = "Select perturbed S-parameters for covariance simulations."
        OpenFileDialog1.Filter = "Menu Files|*.s2p|All files|*.*"
        OpenFileDialog1.Multiselect = True
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.FileName = ""

        If My.Computer.FileSystem.DirectoryExists(CurrentSaveDirectory) Then
            OpenFileDialog1.InitialDirectory = CurrentSaveDirectory
        End If

        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' Only a multi-file selection is processed; with exactly one file the lists stay as they
        ' are and only the plot and combo boxes refresh.
        If OpenFileDialog1.FileNames.Count > 1 Then ' If there is more than one file selected

            If My.Computer.FileSystem.FileExists(OpenFileDialog1.FileNames(0)) Then
                CurrentSaveDirectory = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileNames(0))
            End If

            ' Empty the List Boxes
            While flvPerturbedSParams.Items.Count > 0
                ' Items are removed from the end until each list is empty.
                flvPerturbedSParams.Items.RemoveAt(flvPerturbedSParams.Items.Count - 1)
            End While

            While flvMonteCarloPerturbedSParams.Items.Count > 0
                flvMonteCarloPerturbedSParams.Items.RemoveAt(flvMonteCarloPerturbedSParams.Items.Count - 1)
            End While

            'Now we want to calculate estimate

            Dim TempMatrix0 As New Complex_Number_Class.RealMatrix(1, 1, "")

            Dim WrittenFileName As String

            ' The first file sets the size of the mean matrix and supplies its frequency column.
            Complex_Number_Class.modComplexFunctions.Read(TempMatrix0, OpenFileDialog1.FileNames(0), Nothing, True)

            Dim MeanMatrix As New Complex_Number_Class.RealMatrix(TempMatrix0.NRows, TempMatrix0.NCols, "")
            MeanMatrix.Vector(1) = TempMatrix0.Vector(1)

            Dim icol As Integer

            For ifileN As Integer = 0 To OpenFileDialog1.FileNames.Count - 1

                Complex_Number_Class.modComplexFunctions.Read(TempMatrix0, OpenFileDialog1.FileNames(ifileN), Nothing, True)

                ' Columns 2 to 9, the eight value columns after frequency, are averaged: each file
                ' adds 1/N of its values, so with 4 files each contributes 0.25.
                For icol = 2 To 9
                    MeanMatrix.Vector(icol) = MeanMatrix.Vector(icol) + 1.0 / OpenFileDialog1.FileNames.Count * TempMatrix0.Vector(icol)
                Next

            Next

            Dim CalMechList As New Complex_Number_Class.MechanismList(MeanMatrix.Vector(1), 6.95, -0.01, False, "", 0, False, 0.0, False, 0.0, 0.0, 0.0, 5, 0.001)
            Dim VNA_MechList As New Complex_Number_Class.MechanismList(MeanMatrix.Vector(1), 6.95, -0.01, True, "", 0, False, 0.0, False, 0.0, 0.0, 0.0, 5, 0.001)

            ' The mean is saved beside the first file as <name>_MeanValue with the same extension
            ' and becomes the measurement.
            WrittenFileName = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileNames(0)) & "\" & System.IO.Path.GetFileNameWithoutExtension(OpenFileDialog1.FileNames(0)) & "_MeanValue" & System.IO.Path.GetExtension(OpenFileDialog1.FileNames(0))
            Complex_Number_Class.modComplexFunctions.Write(MeanMatrix, WrittenFileName, Nothing)
            flvMeasSParams.AddToList(WrittenFileName, 0)

            VNA_MechList.AddName(Me.MeasurementName.Text, False, 0, 0.0, 1.0E-24, 0.0)

            For ifileN As Integer = 0 To OpenFileDialog1.FileNames.Count - 1

                Complex_Number_Class.modComplexFunctions.Read(TempMatrix0, OpenFileDialog1.FileNames(ifileN), Nothing, True)

                ' Each raw file is listed unchanged as a Monte Carlo sample, flagged -1.
                flvMonteCarloPerturbedSParams.AddToList(OpenFileDialog1.FileNames(ifileN), -1, False)

                For icol = 2 To 9
                    ' TempMatrix0 is overwritten in place with (x − mean)/(N − 1). N is at least 2
                    ' in this block, so the divisor is never zero; with 4 files, each deviation is
                    ' scaled by 1/3.
                    TempMatrix0.Vector(icol) = (1.0 / (OpenFileDialog1.FileNames.Count - 1) * (TempMatrix0.Vector(icol) - MeanMatrix.Vector(icol)))
                Next

                WrittenFileName = System.IO.Path.GetDirectoryName(OpenFileDialog1.FileNames(ifileN)) & "\" & System.IO.Path.GetFileNameWithoutExtension(OpenFileDialog1.FileNames(ifileN)) & "_Covariance" & System.IO.Path.GetExtension(OpenFileDialog1.FileNames(ifileN))
                Complex_Number_Class.modComplexFunctions.Write(TempMatrix0, WrittenFileName, Nothing)
                ' The covariance file goes to the perturbed list with its full path as its name.
                flvPerturbedSParams.AddToList(WrittenFileName, WrittenFileName, 0.0, -1, False)

                Dim CovarianceName = Me.MeasurementName.Text & "_Covariance_" & ifileN.ToString & System.IO.Path.GetExtension(OpenFileDialog1.FileNames(ifileN))
                CalMechList.AddName(CovarianceName, False, 0, 0.0, 1.0E-24, 0.0)

            Next

        End If

        If AllOKToSave() Then
            UpdatePlot(True)
        End If

        UpdateComboBox()

        Application.DoEvents()

    End Sub


    Private Sub PlotToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlotToolStripMenuItem.Click
        ' Plots when the measurement file exists on disk or its list entry carries a Tag; the
        ' first row of flvMeasSParams must exist either way.
        If My.Computer.FileSystem.FileExists(flvMeasSParams.Items(0).SubItems(1).Text) Or (flvMeasSParams.Items(0).SubItems(1).Tag IsNot Nothing) Then
            Dim Tempmatrix0 As New Complex_Number_Class.RealMatrix(1, 1, "")
            ReadS(Tempmatrix0, flvMeasSParams.Items(0).SubItems(1))
            ' Phase and dB plots are both drawn from the same loaded matrix.
            Tempmatrix0.PlotPhase("", Nothing)
            Tempmatrix0.PlotdB("", Nothing)
        Else
            MsgBox("File " & flvMeasSParams.Items(0).SubItems(1).Text & " does not exist.", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

End Class
