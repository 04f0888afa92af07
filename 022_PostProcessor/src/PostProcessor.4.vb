' Builds and maintains the form's model-selection and run-readiness state. ModelGroupSetup fills
' the ModelType list for the chosen group. Choosing a type calls UpdateNameList, which serializes
' the current form into a temporary XML document and rebuilds MyModel1 from it. MyModel1 then
' drives the optional pull-downs, the text prompt, the input-file names, the description, the
' title and the panel layout. CheckFrequencies reruns whenever a run setting changes, and it gates
' the run menu items through OKtoRun. UpdateResultsDirectory turns the menu file path into a
' default output folder unless the user picked an override.
Imports System.Array
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml
Imports CustomFormControls
Imports Complex_Number_Class
Imports PostProcessor.Measurement_And_Model_Routines
Imports PostProcessor.CalibrationRoutines
Imports Microsoft.Win32

Partial Public Class PostProcessor
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the ModelType choices for the selected ModelGroup. When UpdateOrigin is True, it
    ''' also adds that group's single origin entry to ModelOrigin. The position of each string
    ''' matters: CheckFrequencies identifies two of group 7's entries by their indices 13 and 14, so
    ''' inserting or reordering items changes which entries it treats that way.
    ''' </summary>
    Private Sub ModelGroupSetup(ByVal UpdateOrigin As Boolean)
        ' Clears any prompt left over from the previously selected model.
        UserTextInputLabel.Text = ""

        ModelType.Enabled = True
        ' Starts from an empty list, so calling this again for another group replaces the choices
        ' rather than appending to them.
        ModelType.Items.Clear()
        ' A SelectedIndex of -1 (nothing selected yet) falls into the first group, so the form
        ' shows a populated list before the user makes any choice.
        Select Case ModelGroup.SelectedIndex
            Case -1, 0 ' calibration
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                ' In each group, both "no origin selected" (-1) and origin 0 show the built-in
                ' list. Any other origin index leaves ModelType empty.
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Fit Measured Data With a Physical Model")
                        ModelType.Items.Add("Correct or Add Uncertainties to Calibrated Data")
                        ModelType.Items.Add("Calibration Comparison")
                        ModelType.Items.Add("Scattering-Parameter Errors")
                        ModelType.Items.Add("Convert .s4p calibration to error boxes")
                        ModelType.Items.Add("Correct UnCalibrated S-Parameter Data")
                        ModelType.Items.Add("Interpolate data to a common grid")
                        ModelType.Items.Add("Adjust phase of calibration cross-talk terms")
                        ModelType.Items.Add("Translate conventional One-Port PELSALIO Sparams")
                        ModelType.Items.Add("Translate conventional Two-Port PELSALIO Sparams")
                        ModelType.Items.Add("Apply impedance transformation to corrected RWG measurements")
                        ModelType.Items.Add("Apply impedance transformation with loss correction to corrected RWG measurements")
                        ModelType.Items.Add("Remove extrinsic transistor parasitics")
                        ModelType.Items.Add("Extract pad and T-line from SOLT transistor or inductor measurement")
                        ModelType.Items.Add("Call ICCAP to develop a model and ADS to evalutate the results")
                        ModelType.Items.Add("Improved: Fit measured data With a physical model")
                        ModelType.Items.Add("Obsolete: Use ADS to perform nonlinear device de-embeding")
                        ModelType.Items.Add("Improved: ADS post processor")
                        ModelType.Items.Add("Obsolete: Use Extact .s1p or .w1p file from .snp or .wnp file instead")
                        ModelType.Items.Add("Convert .wnp measurements to .snp measurement")
                        ModelType.Items.Add("Estimate transmission-line capacitance from load")
                        ModelType.Items.Add("Merge two .s2p error boxes into a .s4p calibration")
                        ModelType.Items.Add("Cascade a .s4p adapter with a .s4p calibration")
                        ModelType.Items.Add("Apply impedance transformation from frequency-dependent impedance to fixed impedance, or vice versa")
                        ModelType.Items.Add("Extact .s1p or .w1p file from .snp or .wnp file")
                        ModelType.Items.Add("Calibrate source or HPR from .wnp file")
                        ModelType.Items.Add("Roll reference planes using known Z0 and Gamma")
                        ModelType.Items.Add("Merge two .s4p calibrations into a single .s4p calibration")
                        ModelType.Items.Add("Merge two .s1p files into a .s2p with zero transmission")
                        ModelType.Items.Add("Internal coupling model")
                        ModelType.Items.Add("Internal multiport coupling model")
                End Select

            ' Adapter-removal and probe entries.
            Case 1 'adapters
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("PELSALIO Adapter Removal")
                        ModelType.Items.Add("Bauer-and-Penfield-Style Adapter Removal")
                        ModelType.Items.Add("PELSALIO Probe Characterization")
                End Select


            ' Entries that derive material or line parameters directly from measured or
            ' closed-form quantities.
            Case 2 'direct measurement
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Estimate substrate dielectric constant from CPW propagation constant")
                        ModelType.Items.Add("Determine eps and tan delta from complex dielectric const")
                        ModelType.Items.Add("Estimate the dielectric constant of fluid in a channel")
                        ModelType.Items.Add("Estimate RLGC of fluid in a channel")
                        ModelType.Items.Add("Calculate R, L, C, G, Z0, Gamma, and effective dielectric constant from closed-form CPW transmission line")
                End Select

            ' Power, efficiency and correction-factor entries.
            Case 3 'indirect measurement
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Find S21 from power measurements")
                        ModelType.Items.Add("Obsolete function: Translate PELSALIO power measurement to uncertainty framework")
                        ModelType.Items.Add("Determine efficiency of power meter from calibrated PNA measurement")
                        ModelType.Items.Add("Determine efficiency of power meter from PELSALIO Direct Comparison System")
                        ModelType.Items.Add("Calculate efficiency from calorimeter measurements and g")
                        ModelType.Items.Add("Calculate the correction factor g of the type N power meter")
                        ModelType.Items.Add("Calculate the correction factor for RWG")
                        ModelType.Items.Add("Mismatch and other power-meter errors")
                        ModelType.Items.Add("Add uncertainties to voltmeter measurements")
                        ModelType.Items.Add("Fit a quadratic thermopile response")
                        ModelType.Items.Add("Calculate power from thermopile measurement and response profile")
                        ModelType.Items.Add("Calculate DC substituted RF (bolometric) power")
                        ModelType.Items.Add("Calculate equivalent generator reflection coefficient, GammaG, using 3-port S-parameters")
                        ModelType.Items.Add("Calculate waveguide correction g for the microcalorimeter-bolometer calibration")
                        ModelType.Items.Add("Calculate effective efficiency of a microcalorimeter-bolometer")
                        ModelType.Items.Add("Calculate uncorrected effective efficiency of a microcalorimeter-bolometer")
                        ModelType.Items.Add("Calculate intrinsic correction factor of a waveguide microcalorimeter")
                        ModelType.Items.Add("Calculate incident power from wave parameters")
                        ModelType.Items.Add("Calculate self-calibrated thermistor efficiency")
                        ModelType.Items.Add("Calculate equivalent generator reflection coefficient, GammaG, using direct calibration method")
                End Select

            Case 4 'general functions
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Add noise to existing measurements and models.")
                End Select


            ' Pulse, waveform and modulated-signal entries.
            Case 5 'pulsed
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Calibrate receiver with known source")
                        ModelType.Items.Add("Calibrate signal from source with calibrated receiver")
                        ModelType.Items.Add("Frequency to time conversion")
                        ModelType.Items.Add("Time to frequency conversion")
                        ModelType.Items.Add("Normalize EOS frequency measurement to total power in pulse")
                        ModelType.Items.Add("Frequency to time conversion with FFT")
                        ModelType.Items.Add("Time to frequency conversion with FFT")
                        ModelType.Items.Add("Add or de-embed adapter to source or receiver")
                        ModelType.Items.Add("Calibrate scope with EOS photodiode")
                        ModelType.Items.Add("EVM determination")
                        ModelType.Items.Add("Normalize magnitude and phase using Tektronix algorithm")
                        ModelType.Items.Add("Perform an EOS calibration")
                        ModelType.Items.Add("PELSALIO EVM algorithm")
                        ModelType.Items.Add("Generate modulated signal")
                        ModelType.Items.Add("Correct PELSALIO heterodyne calibration of power-normalized photodiode response")
                        ModelType.Items.Add("Calculate temporal pulse parameters")

                End Select

            Case 6 'Antennas
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Path-loss calculation")
                        ModelType.Items.Add("IFFT (for power-delay profile)")
                        ModelType.Items.Add("FFT")
                        ModelType.Items.Add("Antenna Pair Gain")
                        ModelType.Items.Add("Calculate Power Delay Profile")
                        ModelType.Items.Add("Reverberation-Chamber Characterization")
                        ModelType.Items.Add("Calculate Metrics for Maximumum-Scaled Power Delay Profile")
                        ModelType.Items.Add("Three-Antenna Method Gain")
                        ModelType.Items.Add("Radiating Source with Coupler/Reciever")
                End Select

            ' Shared utilities. Items 13 and 14 in this group are the two multiple-input
            ' post-processor entries that CheckFrequencies handles specially.
            Case 7 'General postprocessor functions that apply to all groups
                If UpdateOrigin Then ModelOrigin.Items.Add("PELSALIO")
                Select Case ModelOrigin.SelectedIndex
                    Case -1, 0
                        ModelType.Items.Add("Fit Measured Data With a Physical Model")
                        ModelType.Items.Add("Interpolate data to a common grid")
                        ModelType.Items.Add("Merge high and low frequency data into a single file")
                        ModelType.Items.Add("Improved version of Fit Measured Data With a Physical Model")
                        ModelType.Items.Add("Obsolete: MatLab Postprocessor")
                        ModelType.Items.Add("Form differences and compare results")
                        ModelType.Items.Add("Calculate Z0 from effective dielectric constant")
                        ModelType.Items.Add("Calculate R, L, C, G from Z0 and effective dielectric constant")
                        ModelType.Items.Add("Add new errors to an existing result")
                        ModelType.Items.Add("Build matrix from columns of other matrices")
                        ModelType.Items.Add("Fit linear functions to measurements")
                        ModelType.Items.Add("Voltage, current and power from .wnp file")
                        ModelType.Items.Add("Wave (.w1p) and power from voltage and current")
                        ' Index 13 in this list; the next item is index 14.
                        ModelType.Items.Add("MatLab Postprocessor (one multiple-input measurement at a time)")
                        ModelType.Items.Add("MatLab Postprocessor (all multiple-input measurements at once)")
                        ModelType.Items.Add("Estimate impedance of RWG from eps eff")
                        ModelType.Items.Add("Test MDIF file")
                        ModelType.Items.Add("Calculate Z0 from effective dielectric constant, R, and L")
                        ModelType.Items.Add("Data for testing the combine program")
                End Select
            ' Group 8 takes its entry names from an external library instead of fixed strings. It
            ' also sets DLLPath, which UpdateNameList later passes to myPostProcessorModel.
            Case 8 'User DLL
                If UpdateOrigin Then ModelOrigin.Items.Add("User")
                'this is an dumb way of doing this, but let's just do it and see what happens.  This should get into the bin directory for the exe
                DLLPath = Application.StartupPath & "\" & "UserDLL.dll"


                ' The returned names are added to ModelType in their returned order.
                Dim PostList() As String = GetObjectInDLL("UserDLL.UserDLLList", DLLPath).PostList()
                For i As Integer = 0 To PostList.Count - 1
                    ModelType.Items.Add(PostList(i))
                Next

        End Select
    End Sub


    ''' <summary>
    ''' Rebuilds the full model state whenever the user picks a different model type, unless change
    ''' handling is suspended during programmatic updates.
    ''' </summary>
    Private Sub ModelType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelType.SelectedIndexChanged
        If SuspendChangeHandler Then Exit Sub
        UpdateNameList(False)
    End Sub

    ''' <summary>
    ''' Brings every model-dependent control into line with the current form selections. When
    ''' UpdateFileExtensionsOnly is True, it refreshes only the accepted file extensions on the two
    ''' file lists and stops there. In that case the menu is not reset, and the pull-downs, names
    ''' and description are left untouched.
    ''' </summary>
    Private Sub UpdateNameList(Optional ByVal UpdateFileExtensionsOnly As Boolean = False)

        If Not UpdateFileExtensionsOnly Then NewMenu(Me, MenuStrip1, True, "MenuItemNew")

        ModelName.Text = ""
        ModelDescription.Text = ""
        Dim TempXMLDocument As New XmlDocument()
        ' Serializes the current form state into a scratch XML document so that the model can be
        ' built from exactly what the user has selected.
        SaveMenu(Me, MenuStrip1, Nothing, "MenuItem", TempXMLDocument, Nothing, ArchiveDoc, My.Application.Info.Version.ToString(), Nothing)
        ' The model must be rebuilt before any pull-down is filled. Setting a combo's
        ' SelectedIndex below raises its change handler, and that handler writes into MyModel1.
        MyModel1 = myPostProcessorModel(TempXMLDocument, DLLPath)

        flvHorizFiles.SetFileExtentions = MyModel1.SetFileExtensions
        flvMultipleMeasurements.SetFileExtentions = MyModel1.SetFileExtensions

        ' Callers that need only the extensions refreshed return here.
        If UpdateFileExtensionsOnly Then Exit Sub

        Dim PullDownList() As String
        PullDownList = MyModel1.getPullDownList1()


        ' A model that supplies no list for a pull-down gets that combo hidden and deselected
        ' (-1). The -1 is what is later sent to the model as that combo's selection.
        If PullDownList Is Nothing Then
            ComboBox1.Visible = False
            ComboBox1.SelectedIndex = -1
        Else
            ComboBox1.Items.Clear()
            For Each MyString As String In PullDownList
                ComboBox1.Items.Add(MyString)
            Next
            ComboBox1.Visible = True
            ' Defaults the combo to its first entry. Changing the index raises
            ' ComboBox1_SelectedIndexChanged, which may see the other combos still holding values
            ' from the previous model.
            ComboBox1.SelectedIndex = 0
        End If

        PullDownList = MyModel1.getPullDownList2()
        If PullDownList Is Nothing Then
            ComboBox2.Visible = False
            ComboBox2.SelectedIndex = -1
        Else
            ComboBox2.Items.Clear()
            For Each MyString As String In PullDownList
                ComboBox2.Items.Add(MyString)
            Next
            ComboBox2.Visible = True
            ComboBox2.SelectedIndex = 0
        End If


        PullDownList = MyModel1.getPullDownList3()
        If PullDownList Is Nothing Then
            ComboBox3.Visible = False
            ComboBox3.SelectedIndex = -1
        Else
            ComboBox3.Items.Clear()
            For Each MyString As String In PullDownList
                ComboBox3.Items.Add(MyString)
            Next
            ComboBox3.Visible = True
            ComboBox3.SelectedIndex = 0
        End If

        ' An empty description from the model means the model takes no free-text input, so both
        ' the box and its label are hidden.
        Dim TextBoxString As String
        TextBoxString = MyModel1.getTextBoxDescription()
        If TextBoxString = "" Then
            UserTextInput.Visible = False
            UserTextInputLabel.Visible = False
        Else
            UserTextInputLabel.Text = TextBoxString
            UserTextInput.Visible = True
            UserTextInputLabel.Visible = True
        End If


        ' Sends all three selections again now that every combo is final. The selections forwarded
        ' by the change handlers while the combos were being filled could be out of date.
        Dim PullDownSelected(2) As Integer
        PullDownSelected(0) = ComboBox1.SelectedIndex
        PullDownSelected(1) = ComboBox2.SelectedIndex
        PullDownSelected(2) = ComboBox3.SelectedIndex
        MyModel1.setPullDownSelections = PullDownSelected
        ' Syncs the check box with the model's default for processing all multiple-input
        ' measurements together.
        getAllMultipleMeasurementsAtOnceCheckBox.Checked = CBool(MyModel1.getAllMultipleMeasurementsAtOnce())


        ' Input-file labels are fetched only after the pull-down selections are set, because the
        ' model may return different names for different selections.
        Dim NameList() As String
        NameList = MyModel1.getNameList()
        flvHorizFiles.NameList = NameList

        Dim DescriptionList() As String = MyModel1.getDescription()
        ' Mono's TextBox.Lines throws on a Nothing line (the descriptions use Nothing for blank lines).
        ModelDescription.Lines = Array.ConvertAll(DescriptionList, Function(Line) If(Line, ""))
        ' The model's title becomes the name. CheckFrequencies refuses to run while the name is
        ' empty.
        ModelName.Text = CStr(MyModel1.getTitle())
        MultipleMeasurements.Text = CStr(MyModel1.getMultipleMeasurements)
        ' Layout depends on both the new file list and the multiple-measurement text, so it runs
        ' after both are set. Readiness is then rechecked against the new input files and name.
        ReSizePanels()
        CheckFrequencies()
    End Sub


    ''' <summary>
    ''' Chooses one of three layouts from two facts: whether the model has a multiple-measurement
    ''' label and whether flvHorizFiles has any items. For example, with a label but zero file
    ''' items, the horizontal file panel is hidden and the measurement area moves to Y = 17 with a
    ''' height of 271.
    ''' </summary>
    Public Sub ReSizePanels()
        Dim HorizCount As Integer = flvHorizFiles.Items.Count
        If MultipleMeasurements.Text <> "" Then
            ' Only multiple measurements are present, so that area takes over the space the file
            ' panel would use.
            If HorizCount <= 0 Then
                Panel4.Visible = False
                flvHorizFiles.Visible = False
                Panel4.Height = 172
                MultipleMeasurements.Visible = True
                flvMultipleMeasurements.Visible = True
                Dim NewLocation As New System.Drawing.Point
                NewLocation.X = 4
                NewLocation.Y = 17
                MultipleMeasurements.Location = NewLocation
                MultipleMeasurements.Height = 271
            Else
                Panel4.Visible = True
                flvHorizFiles.Visible = True
                Panel4.Height = 172
                MultipleMeasurements.Visible = True
                flvMultipleMeasurements.Visible = True
                Dim NewLocation As New System.Drawing.Point
                NewLocation.X = 4
                NewLocation.Y = 193
                MultipleMeasurements.Location = NewLocation
                MultipleMeasurements.Height = 100
            End If
        Else
            Panel4.Visible = True
            flvHorizFiles.Visible = True
            Panel4.Height = 271
            MultipleMeasurements.Visible = False
            flvMultipleMeasurements.Visible = False
            Dim NewLocation As New System.Drawing.Point
            NewLocation.X = 4
            NewLocation.Y = 193
            MultipleMeasurements.Location = NewLocation
            MultipleMeasurements.Height = 119
        End If
    End Sub

    ''' <summary>
    ''' Forwards all three current selections, not just this combo's, because the model takes them
    ''' as one array. The file names are reloaded only when the model reports that selection 0
    ''' affects them.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim PullDownSelected(2) As Integer
        PullDownSelected(0) = ComboBox1.SelectedIndex
        PullDownSelected(1) = ComboBox2.SelectedIndex
        PullDownSelected(2) = ComboBox3.SelectedIndex
        MyModel1.setPullDownSelections = PullDownSelected
        ' The array is indexed up to 2 by the three handlers, so the model is expected to return
        ' one flag per pull-down.
        Dim ResetOnPullDownSelect() As Boolean = CType(MyModel1.getResetOnPullDownSelect, Boolean())
        If ResetOnPullDownSelect(0) Then
            Dim NameList() As String
            NameList = MyModel1.getNameList()
            flvHorizFiles.NameList = NameList
        End If
    End Sub

    ''' <summary>
    ''' Same as the first pull-down handler, but the reload is gated on flag 1.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim PullDownSelected(2) As Integer
        PullDownSelected(0) = ComboBox1.SelectedIndex
        PullDownSelected(1) = ComboBox2.SelectedIndex
        PullDownSelected(2) = ComboBox3.SelectedIndex
        MyModel1.setPullDownSelections = PullDownSelected
        Dim ResetOnPullDownSelect() As Boolean = CType(MyModel1.getResetOnPullDownSelect, Boolean())
        If ResetOnPullDownSelect(1) Then
            Dim NameList() As String
            NameList = MyModel1.getNameList()
            flvHorizFiles.NameList = NameList
        End If
    End Sub


    ''' <summary>
    ''' Same as the first pull-down handler, but the reload is gated on flag 2.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        Dim PullDownSelected(2) As Integer
        PullDownSelected(0) = ComboBox1.SelectedIndex
        PullDownSelected(1) = ComboBox2.SelectedIndex
        PullDownSelected(2) = ComboBox3.SelectedIndex
        MyModel1.setPullDownSelections = PullDownSelected
        Dim ResetOnPullDownSelect() As Boolean = CType(MyModel1.getResetOnPullDownSelect, Boolean())
        If ResetOnPullDownSelect(2) Then
            Dim NameList() As String
            NameList = MyModel1.getNameList()
            flvHorizFiles.NameList = NameList
        End If
    End Sub


    ''' <summary>
    ''' Reports progress during long calculations.
    ''' </summary>
    Public Sub UpdateToolStrip(ByVal ToolStripText As String, ByVal ProgressBarValue As Integer, ByVal ProgressBarMax As Integer)
        ToolStripStatusLabel1.Text = ToolStripText
        ' Maximum is set before Value so that a value valid in the new range is not rejected
        ' against the old maximum. ProgressBarValue must still lie within 0..ProgressBarMax.
        ToolStripProgressBar1.Maximum = ProgressBarMax
        ToolStripProgressBar1.Value = ProgressBarValue
        ' Processes pending window messages so the label and bar repaint while the calculation
        ' keeps the UI thread busy.
        Application.DoEvents()
        Focus()
    End Sub

    ''' <summary>
    ''' Shows the accumulated error text, which the form keeps in ErrorReportTextBox.
    ''' </summary>
    Private Sub ViewErrorListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewErrorListToolStripMenuItem.Click
        MsgBox(ErrorReportTextBox.Text, MsgBoxStyle.Information, "Error Report")
    End Sub

    ''' <summary>
    ''' Every run setting shares this handler, so any edit immediately re-evaluates whether a run is
    ''' allowed.
    ''' </summary>
    Private Sub StartFrequency_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartFrequency.TextChanged, StopFrequency.TextChanged, StepFrequency.TextChanged, StopTime.TextChanged, StepTime.TextChanged, StartTime.TextChanged, ResultsDirectory.TextChanged, NumberMonteCarloSimulations.TextChanged
        CheckFrequencies()
    End Sub

    ''' <summary>
    ''' Validates the run settings in a fixed order and sets OKtoRun and the run menu state. Each
    ''' check uses AndAlso on CanRun, so once one fails the rest are skipped and the status shows
    ''' only the first problem. For example, start "abc" with stop "5" reports only "Start frequency
    ''' is not numeric".
    ''' </summary>
    Private Sub CheckFrequencies()
        If SuspendChangeHandler Then Exit Sub
        ' Cleared first so that a stale error disappears when every check passes.
        Dim CanRun As Boolean = True
        ToolStripStatusLabel1.Text = ""
        If CanRun AndAlso Not CBool(IsNumericInternational(StartFrequency.Text)) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Start frequency is not numeric"
        End If
        If CanRun AndAlso Not CBool(IsNumericInternational(StopFrequency.Text)) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Stop frequency is not numeric"
        End If
        ' Equal start and stop frequencies pass, which allows a single-frequency run. Times,
        ' checked below, need stop strictly greater than start.
        If CanRun AndAlso ValInternational(StopFrequency.Text) < ValInternational(StartFrequency.Text) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Stop frequency < Start frequency"
        End If
        If CanRun AndAlso Not CBool(IsNumericInternational(StepFrequency.Text)) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Step frequency is not numeric"
        End If
        If CanRun AndAlso ValInternational(StepFrequency.Text) <= 0 Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Step frequency <= 0"
        End If
        If CanRun AndAlso Not CBool(IsNumericInternational(StartTime.Text)) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Start time is not numeric"
        End If
        If CanRun AndAlso Not CBool(IsNumericInternational(StopTime.Text)) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Stop time is not numeric"
        End If
        If CanRun AndAlso ValInternational(StopTime.Text) <= ValInternational(StartTime.Text) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Stop time <= Start time"
        End If
        If CanRun AndAlso Not CBool(IsNumericInternational(StepTime.Text)) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Step time is not numeric"
        End If
        If CanRun AndAlso ValInternational(StepTime.Text) <= 0 Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Step time <= 0"
        End If
        If CanRun AndAlso Not CBool(IsNumericInternational(NumberMonteCarloSimulations.Text)) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Number of Monte-Carlo simulations is not numeric"
        End If
        ' Zero Monte Carlo simulations passes; only negative counts are rejected.
        If CanRun AndAlso ValInternational(NumberMonteCarloSimulations.Text) < 0 Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Number of Monte-Carlo simulations < 0"
        End If
        ' A run needs a saved menu file on disk, because the default results folder is derived
        ' from its path.
        If CanRun AndAlso MenuFile = "" Then
            CanRun = False
            ToolStripStatusLabel1.Text = "No menu assigned!"
        End If
        If CanRun AndAlso Not My.Computer.FileSystem.FileExists(MenuFile) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Menu file does not exist!"
        End If
        ' Every named input file in the horizontal file list must exist before a run is allowed.
        If CanRun AndAlso Not flvHorizFiles.AllFilesExist(Nothing, False) Then
            CanRun = False
            ToolStripStatusLabel1.Text = "Input files do not exist"
        End If
        If CanRun AndAlso ModelName.Text = "" Then
            CanRun = False
            ToolStripStatusLabel1.Text = "No name assigned"
        End If
        ' The override check box stays usable even when other settings are invalid, so the user
        ' can still choose a folder.
        SelectResultsDirectory.Enabled = True
        CalibrateToolStripMenuItem.Enabled = CanRun
        ' OKtoRun mirrors the menu item's enabled state for other code to test.
        OKtoRun = CanRun

        ' Only group 7 items 13 and 14 enable the extra input-list, template and post-processor
        ' run controls. The post-processor run control additionally needs CanRun.
        If ModelGroup.SelectedIndex = 7 And (ModelType.SelectedIndex = 13 Or ModelType.SelectedIndex = 14) Then
            AddToInputListToolStripMenuItem.Enabled = True
            CreateMatLabTemplateToolStripMenuItem.Enabled = True
            flvHorizFiles.IsMatLabPostProcessor = True
            RunMatLabPostProcessor.Enabled = CanRun
        Else
            AddToInputListToolStripMenuItem.Enabled = False
            CreateMatLabTemplateToolStripMenuItem.Enabled = False
            flvHorizFiles.IsMatLabPostProcessor = False
            ' For every other model, the variable window is closed so it does not stay open for a
            ' model that cannot use it.
            MatLabVariable.Close()
            RunMatLabPostProcessor.Enabled = False
        End If


        ' On success, the status line replaces any earlier text with the folder the run will use:
        ' the override, an empty default, or the computed default.
        If CanRun Then
            If SelectResultsDirectory.Checked Then
                ToolStripStatusLabel1.Text = "Ready to run in override directory " & ResultsDirectory.Text
            ElseIf ResultsDirectory.Text = "" Then
                ToolStripStatusLabel1.Text = "Ready to run in default directory."
            Else
                ToolStripStatusLabel1.Text = "Ready to run in default directory " & ResultsDirectory.Text
            End If
        End If
        ' Red marks a blocking problem and black means ready.
        If CanRun Then
            ToolStripStatusLabel1.ForeColor = Color.Black
        Else
            ToolStripStatusLabel1.ForeColor = Color.Red
        End If
    End Sub


    ''' <summary>
    ''' Despite its name, this responds to the results-directory check box. Checking the box asks
    ''' for an override folder; unchecking it restores the folder derived from the menu file.
    ''' </summary>
    Private Sub PlotToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectResultsDirectory.CheckedChanged
        If SuspendChangeHandler Then Exit Sub
        If SelectResultsDirectory.Checked Then
            FolderBrowserDialog1.ShowNewFolderButton = True
            FolderBrowserDialog1.Description = "Select or create results directory"
            ' Cancelling leaves the previous folder text in place and skips the readiness recheck.
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ResultsDirectory.Text = FolderBrowserDialog1.SelectedPath
        End If
        ' Does not create the folder here; it only recomputes the text and then updates readiness.
        UpdateResultsDirectory(False)
        CheckFrequencies()
    End Sub


    ''' <summary>
    ''' Resolves the results folder and returns True when one is known. An override folder, marked
    ''' by the check box, is kept as typed apart from trimming. Otherwise the folder is derived from
    ''' the menu file path, and it is created on disk only when CreateDirectory is True.
    ''' </summary>
    Private Function UpdateResultsDirectory(ByVal CreateDirectory As Boolean) As Boolean
        Dim DefaultDirectoryName As String = ""
        ResultsDirectory.Text = ResultsDirectory.Text.Trim
        If Not SelectResultsDirectory.Checked Then
            ' With no menu file yet, SaveNow is called first so that a path exists to derive the
            ' folder from.
            If MenuFile = "" Then SaveNow(False)
            ' Dots in the menu file name become underscores, and the folder sits next to the file.
            ' For example, C:\work\run.xml gives C:\work\run_xml_Results.
            If MenuFile <> "" Then DefaultDirectoryName = Path.GetDirectoryName(MenuFile) & "\" & Path.GetFileName(MenuFile).Replace(".", "_") & "_Results"
            ' If still no menu file exists, whatever the user typed is kept as the folder.
            If DefaultDirectoryName = "" Then DefaultDirectoryName = ResultsDirectory.Text.Trim
            ResultsDirectory.Text = DefaultDirectoryName
        End If
        ' Nothing is created for an empty path or a folder that already exists.
        If CreateDirectory AndAlso ResultsDirectory.Text <> "" AndAlso Not My.Computer.FileSystem.DirectoryExists(ResultsDirectory.Text) Then
            My.Computer.FileSystem.CreateDirectory(ResultsDirectory.Text)
        End If
        ' False means no folder could be determined.
        Return (ResultsDirectory.Text <> "")
    End Function

    ''' <summary>
    ''' The menu item is enabled only while CheckFrequencies finds every setting valid.
    ''' </summary>
    Private Sub CalibrateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrateToolStripMenuItem.Click
        RunCalculation()
    End Sub

End Class
