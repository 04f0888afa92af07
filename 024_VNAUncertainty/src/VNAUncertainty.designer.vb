Partial Class VNAUncertainty
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VNAUncertainty))
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBoxDUT5 = New System.Windows.Forms.GroupBox
        Me.PanelDUT5 = New System.Windows.Forms.Panel
        Me.GroupBoxDUT4 = New System.Windows.Forms.GroupBox
        Me.PanelDUT4 = New System.Windows.Forms.Panel
        Me.GroupBoxDUT1 = New System.Windows.Forms.GroupBox
        Me.PanelDUT1 = New System.Windows.Forms.Panel
        Me.GroupBoxDUT8 = New System.Windows.Forms.GroupBox
        Me.PanelDUT8 = New System.Windows.Forms.Panel
        Me.GroupBoxDUT7 = New System.Windows.Forms.GroupBox
        Me.PanelDUT7 = New System.Windows.Forms.Panel
        Me.GroupBoxDUT6 = New System.Windows.Forms.GroupBox
        Me.PanelDUT6 = New System.Windows.Forms.Panel
        Me.GroupBoxPort2 = New System.Windows.Forms.GroupBox
        Me.PanelTP2 = New System.Windows.Forms.Panel
        Me.ComboBoxPort = New System.Windows.Forms.ComboBox
        Me.GroupBoxPort7 = New System.Windows.Forms.GroupBox
        Me.PanelTP7 = New System.Windows.Forms.Panel
        Me.GroupBoxPort4 = New System.Windows.Forms.GroupBox
        Me.PanelTP4 = New System.Windows.Forms.Panel
        Me.GroupBoxPort5 = New System.Windows.Forms.GroupBox
        Me.PanelTP5 = New System.Windows.Forms.Panel
        Me.GroupBoxPort1 = New System.Windows.Forms.GroupBox
        Me.PanelTP1 = New System.Windows.Forms.Panel
        Me.VNADataType = New System.Windows.Forms.ComboBox
        Me.CalibrationEngine = New System.Windows.Forms.ComboBox
        Me.VNANumberOfPorts = New System.Windows.Forms.ComboBox
        Me.GroupBoxPort8 = New System.Windows.Forms.GroupBox
        Me.PanelTP8 = New System.Windows.Forms.Panel
        Me.GroupBoxPort6 = New System.Windows.Forms.GroupBox
        Me.PanelTP6 = New System.Windows.Forms.Panel
        Me.GroupBoxPort3 = New System.Windows.Forms.GroupBox
        Me.PanelTP3 = New System.Windows.Forms.Panel
        Me.GroupBoxDUT3 = New System.Windows.Forms.GroupBox
        Me.PanelDUT3 = New System.Windows.Forms.Panel
        Me.GroupBoxDUT2 = New System.Windows.Forms.GroupBox
        Me.PanelDUT2 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.MeasurementNotes = New System.Windows.Forms.GroupBox
        Me.MeasurementNotesTextBox = New System.Windows.Forms.TextBox
        Me.CalKitDescription = New System.Windows.Forms.GroupBox
        Me.CalKitTextBox = New System.Windows.Forms.TextBox
        Me.CalibrationEngineDescription = New System.Windows.Forms.GroupBox
        Me.CalibrationEngineDescriptionTextBox = New System.Windows.Forms.TextBox
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.LSNA_Before_After = New System.Windows.Forms.ComboBox
        Me.AfterPowerPhaseCalibrationBox = New System.Windows.Forms.GroupBox
        Me.AfterEfficiencyBox = New System.Windows.Forms.GroupBox
        Me.HPR_Port_Label = New System.Windows.Forms.Label
        Me.PM_Port_Label = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.AfterPanelHPRMeasurement = New System.Windows.Forms.Panel
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.AfterPanelPMMeasurement = New System.Windows.Forms.Panel
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.AfterPanelHPR = New System.Windows.Forms.Panel
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.AfterPanelPM = New System.Windows.Forms.Panel
        Me.GroupBox15 = New System.Windows.Forms.GroupBox
        Me.AfterPanelHPRMismatch = New System.Windows.Forms.Panel
        Me.GroupBox16 = New System.Windows.Forms.GroupBox
        Me.AfterPanelPMMismatch = New System.Windows.Forms.Panel
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.AfterPanelHPRAdapter = New System.Windows.Forms.Panel
        Me.AfterPMAdaptBox = New System.Windows.Forms.GroupBox
        Me.AfterPanelPMAdapter = New System.Windows.Forms.Panel
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.BeforePowerPhaseCalibrationBox = New System.Windows.Forms.GroupBox
        Me.BeforeEfficiencyBox = New System.Windows.Forms.GroupBox
        Me.PM_Port = New System.Windows.Forms.ComboBox
        Me.HPR_Port = New System.Windows.Forms.ComboBox
        Me.BeforeHPRMeasurement = New System.Windows.Forms.GroupBox
        Me.BeforePanelHPRMeasurement = New System.Windows.Forms.Panel
        Me.BeforePMMeasurement = New System.Windows.Forms.GroupBox
        Me.BeforePanelPMMeasurement = New System.Windows.Forms.Panel
        Me.BeforeHPRAmplitude = New System.Windows.Forms.GroupBox
        Me.BeforePanelHPR = New System.Windows.Forms.Panel
        Me.BeforePMAmplitude = New System.Windows.Forms.GroupBox
        Me.BeforePanelPM = New System.Windows.Forms.Panel
        Me.BeforeHPRMismatch = New System.Windows.Forms.GroupBox
        Me.BeforePanelHPRMismatch = New System.Windows.Forms.Panel
        Me.BeforePMMismatch = New System.Windows.Forms.GroupBox
        Me.BeforePanelPMMismatch = New System.Windows.Forms.Panel
        Me.BeforeHPRAdaptBox = New System.Windows.Forms.GroupBox
        Me.BeforePanelHPRAdapter = New System.Windows.Forms.Panel
        Me.BeforePMAdaptBox = New System.Windows.Forms.GroupBox
        Me.BeforePanelPMAdapter = New System.Windows.Forms.Panel
        Me.BeforePowerAdapt = New System.Windows.Forms.PictureBox
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SelectResultsDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ResultsDirectory = New System.Windows.Forms.ToolStripTextBox
        Me.InitializeCalibrationEngineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReInitializeCalibrationEngineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CalibrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.SetExperimentNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetExperimentName = New System.Windows.Forms.ToolStripTextBox
        Me.DUTSuffixToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DUTSuffix = New System.Windows.Forms.ToolStripTextBox
        Me.CovarianceAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MonteCarloAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.NumberMonteCarloSimulations = New System.Windows.Forms.ToolStripTextBox
        Me.RunCalculationsInParallel = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.SetEpsEffEstimateToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.RealPartToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.EpsEffR = New System.Windows.Forms.ToolStripTextBox
        Me.ImagPartToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.EpsEffI = New System.Windows.Forms.ToolStripTextBox
        Me.MultiCalEpsilonEffectiveOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EPS_TRACK_FREQ = New System.Windows.Forms.ToolStripTextBox
        Me.NumberOfAveragesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EPS_NUMBER_FREQ = New System.Windows.Forms.ToolStripTextBox
        Me.SignToleranceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SIGN_TOL = New System.Windows.Forms.ToolStripTextBox
        Me.ReferenceplaneTranslationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReferencePlaneTrans = New System.Windows.Forms.ToolStripTextBox
        Me.SecondtierCalibration = New System.Windows.Forms.ToolStripMenuItem
        Me.FixtureLength1 = New System.Windows.Forms.ToolStripTextBox
        Me.FixtureLength2 = New System.Windows.Forms.ToolStripTextBox
        Me.TRLRefImpedance50OhmsSet = New System.Windows.Forms.ToolStripMenuItem
        Me.TurnOnSmoothingChecked = New System.Windows.Forms.ToolStripMenuItem
        Me.TurnOnSmoothingValue = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FormAverageOfDUTMeasurementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UseOscilloscopeToCalibratePhaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WaveNormalization = New System.Windows.Forms.ToolStripComboBox
        Me.UsePMCalFactorInsteadOfEff = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.SetPhaseOfFundamental = New System.Windows.Forms.ToolStripMenuItem
        Me.NormFreq = New System.Windows.Forms.ToolStripTextBox
        Me.CalculatesnpFilesFromwnp = New System.Windows.Forms.ToolStripMenuItem
        Me.Extract1Port = New System.Windows.Forms.ToolStripMenuItem
        Me.Extract1PortValue = New System.Windows.Forms.ToolStripTextBox
        Me.AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UseConventionalCrosstalkModel = New System.Windows.Forms.ToolStripMenuItem
        Me.InterpolationMethodToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MagnitudePhaseInterpolationMethod = New System.Windows.Forms.ToolStripComboBox
        Me.SaveDUTmeasFilesInResultsDirectory = New System.Windows.Forms.ToolStripMenuItem
        Me.SavemeasFilesInSubdirectories = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveIQErrorsWithDUTs = New System.Windows.Forms.ToolStripMenuItem
        Me.Binary = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.VerboseReportingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewErrorListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ADSExampleFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.LoadOneportSOLExampleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadTwoportSOLTExampleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadTwoportTSMExampleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Process1 = New System.Diagnostics.Process
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ErrorReportTextBox = New System.Windows.Forms.TextBox
        Me.CalibrationMenuTextBox = New System.Windows.Forms.TextBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Button2 = New System.Windows.Forms.Button
        Me.ContextMenuStrip2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBoxDUT5.SuspendLayout()
        Me.GroupBoxDUT4.SuspendLayout()
        Me.GroupBoxDUT1.SuspendLayout()
        Me.GroupBoxDUT8.SuspendLayout()
        Me.GroupBoxDUT7.SuspendLayout()
        Me.GroupBoxDUT6.SuspendLayout()
        Me.GroupBoxPort2.SuspendLayout()
        Me.GroupBoxPort7.SuspendLayout()
        Me.GroupBoxPort4.SuspendLayout()
        Me.GroupBoxPort5.SuspendLayout()
        Me.GroupBoxPort1.SuspendLayout()
        Me.GroupBoxPort8.SuspendLayout()
        Me.GroupBoxPort6.SuspendLayout()
        Me.GroupBoxPort3.SuspendLayout()
        Me.GroupBoxDUT3.SuspendLayout()
        Me.GroupBoxDUT2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.MeasurementNotes.SuspendLayout()
        Me.CalKitDescription.SuspendLayout()
        Me.CalibrationEngineDescription.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.AfterPowerPhaseCalibrationBox.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.AfterPMAdaptBox.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BeforePowerPhaseCalibrationBox.SuspendLayout()
        Me.BeforeHPRMeasurement.SuspendLayout()
        Me.BeforePMMeasurement.SuspendLayout()
        Me.BeforeHPRAmplitude.SuspendLayout()
        Me.BeforePMAmplitude.SuspendLayout()
        Me.BeforeHPRMismatch.SuspendLayout()
        Me.BeforePMMismatch.SuspendLayout()
        Me.BeforeHPRAdaptBox.SuspendLayout()
        Me.BeforePMAdaptBox.SuspendLayout()
        CType(Me.BeforePowerAdapt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripSeparator3, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.PasteToolStripMenuItem1, Me.ToolStripMenuItem4})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(174, 120)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.ToolStripMenuItem1.Text = "Edit"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(170, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(173, 22)
        Me.ToolStripMenuItem2.Text = "Create new"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(173, 22)
        Me.ToolStripMenuItem3.Text = "&Browse for existing"
        '
        'PasteToolStripMenuItem1
        '
        Me.PasteToolStripMenuItem1.Name = "PasteToolStripMenuItem1"
        Me.PasteToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.PasteToolStripMenuItem1.Text = "Paste"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(173, 22)
        Me.ToolStripMenuItem4.Text = "Delete"
        '
        'StatusStrip1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.StatusStrip1, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.StatusStrip1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 516)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.HelpProvider1.SetShowHelp(Me.StatusStrip1, True)
        Me.StatusStrip1.Size = New System.Drawing.Size(721, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        Me.ToolTip1.SetToolTip(Me.StatusStrip1, "Look here to see if your calibration is ready to run." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(75, 16)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        Me.ToolStripStatusLabel1.ToolTipText = "Press F1 for help."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.GroupBoxDUT5)
        Me.TabPage1.Controls.Add(Me.GroupBoxDUT4)
        Me.TabPage1.Controls.Add(Me.GroupBoxDUT1)
        Me.TabPage1.Controls.Add(Me.GroupBoxDUT8)
        Me.TabPage1.Controls.Add(Me.GroupBoxDUT7)
        Me.TabPage1.Controls.Add(Me.GroupBoxDUT6)
        Me.TabPage1.Controls.Add(Me.GroupBoxPort2)
        Me.TabPage1.Controls.Add(Me.ComboBoxPort)
        Me.TabPage1.Controls.Add(Me.GroupBoxPort7)
        Me.TabPage1.Controls.Add(Me.GroupBoxPort4)
        Me.TabPage1.Controls.Add(Me.GroupBoxPort5)
        Me.TabPage1.Controls.Add(Me.GroupBoxPort1)
        Me.TabPage1.Controls.Add(Me.VNADataType)
        Me.TabPage1.Controls.Add(Me.CalibrationEngine)
        Me.TabPage1.Controls.Add(Me.VNANumberOfPorts)
        Me.TabPage1.Controls.Add(Me.GroupBoxPort8)
        Me.TabPage1.Controls.Add(Me.GroupBoxPort6)
        Me.TabPage1.Controls.Add(Me.GroupBoxPort3)
        Me.TabPage1.Controls.Add(Me.GroupBoxDUT3)
        Me.TabPage1.Controls.Add(Me.GroupBoxDUT2)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage1, "10")
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.TabPage1, True)
        Me.TabPage1.Size = New System.Drawing.Size(712, 455)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Vector-network-analyzer"
        Me.ToolTip1.SetToolTip(Me.TabPage1, "Settings for the main VNA calibration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.TabPage1.ToolTipText = "Settings for the main VNA calibration"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(375, 284)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(293, 58)
        Me.Panel1.TabIndex = 35
        '
        'GroupBoxDUT5
        '
        Me.GroupBoxDUT5.BackColor = System.Drawing.Color.White
        Me.GroupBoxDUT5.Controls.Add(Me.PanelDUT5)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxDUT5, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxDUT5, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxDUT5.Location = New System.Drawing.Point(86, 323)
        Me.GroupBoxDUT5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT5.Name = "GroupBoxDUT5"
        Me.GroupBoxDUT5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxDUT5, True)
        Me.GroupBoxDUT5.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxDUT5.TabIndex = 31
        Me.GroupBoxDUT5.TabStop = False
        Me.GroupBoxDUT5.Text = "Port 5 DUT Port and Cable Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDUT5, "A cascade of models for the cables and test ports on port 2." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelDUT5
        '
        Me.PanelDUT5.AutoScroll = True
        Me.PanelDUT5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelDUT5, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelDUT5, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelDUT5.Location = New System.Drawing.Point(2, 15)
        Me.PanelDUT5.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelDUT5.Name = "PanelDUT5"
        Me.HelpProvider1.SetShowHelp(Me.PanelDUT5, True)
        Me.PanelDUT5.Size = New System.Drawing.Size(280, 81)
        Me.PanelDUT5.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.PanelDUT5, "Press F1 for help.")
        '
        'GroupBoxDUT4
        '
        Me.GroupBoxDUT4.BackColor = System.Drawing.Color.White
        Me.GroupBoxDUT4.Controls.Add(Me.PanelDUT4)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxDUT4, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxDUT4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxDUT4.Location = New System.Drawing.Point(86, 323)
        Me.GroupBoxDUT4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT4.Name = "GroupBoxDUT4"
        Me.GroupBoxDUT4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxDUT4, True)
        Me.GroupBoxDUT4.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxDUT4.TabIndex = 31
        Me.GroupBoxDUT4.TabStop = False
        Me.GroupBoxDUT4.Text = "Port 4 DUT Port and Cable Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDUT4, "A cascade of models for the cables and test ports on port 2." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelDUT4
        '
        Me.PanelDUT4.AutoScroll = True
        Me.PanelDUT4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelDUT4, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelDUT4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelDUT4.Location = New System.Drawing.Point(2, 15)
        Me.PanelDUT4.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelDUT4.Name = "PanelDUT4"
        Me.HelpProvider1.SetShowHelp(Me.PanelDUT4, True)
        Me.PanelDUT4.Size = New System.Drawing.Size(280, 81)
        Me.PanelDUT4.TabIndex = 1
        '
        'GroupBoxDUT1
        '
        Me.GroupBoxDUT1.BackColor = System.Drawing.Color.White
        Me.GroupBoxDUT1.Controls.Add(Me.PanelDUT1)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxDUT1, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxDUT1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxDUT1.Location = New System.Drawing.Point(86, 323)
        Me.GroupBoxDUT1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT1.Name = "GroupBoxDUT1"
        Me.GroupBoxDUT1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxDUT1, True)
        Me.GroupBoxDUT1.Size = New System.Drawing.Size(282, 98)
        Me.GroupBoxDUT1.TabIndex = 29
        Me.GroupBoxDUT1.TabStop = False
        Me.GroupBoxDUT1.Text = "Port 1 Cable and DUT Port Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDUT1, "A cascade of models for the cables and test ports on port 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelDUT1
        '
        Me.PanelDUT1.AutoScroll = True
        Me.PanelDUT1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelDUT1, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelDUT1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelDUT1.Location = New System.Drawing.Point(2, 15)
        Me.PanelDUT1.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelDUT1.Name = "PanelDUT1"
        Me.HelpProvider1.SetShowHelp(Me.PanelDUT1, True)
        Me.PanelDUT1.Size = New System.Drawing.Size(278, 81)
        Me.PanelDUT1.TabIndex = 0
        '
        'GroupBoxDUT8
        '
        Me.GroupBoxDUT8.BackColor = System.Drawing.Color.White
        Me.GroupBoxDUT8.Controls.Add(Me.PanelDUT8)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxDUT8, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxDUT8, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxDUT8.Location = New System.Drawing.Point(86, 323)
        Me.GroupBoxDUT8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT8.Name = "GroupBoxDUT8"
        Me.GroupBoxDUT8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxDUT8, True)
        Me.GroupBoxDUT8.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxDUT8.TabIndex = 31
        Me.GroupBoxDUT8.TabStop = False
        Me.GroupBoxDUT8.Text = "Port 8 DUT Port and Cable Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDUT8, "A cascade of models for the cables and test ports on port 2." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelDUT8
        '
        Me.PanelDUT8.AutoScroll = True
        Me.PanelDUT8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelDUT8, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelDUT8, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelDUT8.Location = New System.Drawing.Point(2, 15)
        Me.PanelDUT8.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelDUT8.Name = "PanelDUT8"
        Me.HelpProvider1.SetShowHelp(Me.PanelDUT8, True)
        Me.PanelDUT8.Size = New System.Drawing.Size(280, 81)
        Me.PanelDUT8.TabIndex = 1
        '
        'GroupBoxDUT7
        '
        Me.GroupBoxDUT7.BackColor = System.Drawing.Color.White
        Me.GroupBoxDUT7.Controls.Add(Me.PanelDUT7)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxDUT7, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxDUT7, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxDUT7.Location = New System.Drawing.Point(86, 323)
        Me.GroupBoxDUT7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT7.Name = "GroupBoxDUT7"
        Me.GroupBoxDUT7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxDUT7, True)
        Me.GroupBoxDUT7.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxDUT7.TabIndex = 31
        Me.GroupBoxDUT7.TabStop = False
        Me.GroupBoxDUT7.Text = "Port 7 DUT Port and Cable Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDUT7, "A cascade of models for the cables and test ports on port 2." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelDUT7
        '
        Me.PanelDUT7.AutoScroll = True
        Me.PanelDUT7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelDUT7, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelDUT7, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelDUT7.Location = New System.Drawing.Point(2, 15)
        Me.PanelDUT7.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelDUT7.Name = "PanelDUT7"
        Me.HelpProvider1.SetShowHelp(Me.PanelDUT7, True)
        Me.PanelDUT7.Size = New System.Drawing.Size(280, 81)
        Me.PanelDUT7.TabIndex = 1
        '
        'GroupBoxDUT6
        '
        Me.GroupBoxDUT6.BackColor = System.Drawing.Color.White
        Me.GroupBoxDUT6.Controls.Add(Me.PanelDUT6)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxDUT6, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxDUT6, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxDUT6.Location = New System.Drawing.Point(86, 323)
        Me.GroupBoxDUT6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT6.Name = "GroupBoxDUT6"
        Me.GroupBoxDUT6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxDUT6, True)
        Me.GroupBoxDUT6.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxDUT6.TabIndex = 31
        Me.GroupBoxDUT6.TabStop = False
        Me.GroupBoxDUT6.Text = "Port 6 DUT Port and Cable Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDUT6, "A cascade of models for the cables and test ports on port 2." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelDUT6
        '
        Me.PanelDUT6.AutoScroll = True
        Me.PanelDUT6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelDUT6, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelDUT6, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelDUT6.Location = New System.Drawing.Point(2, 15)
        Me.PanelDUT6.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelDUT6.Name = "PanelDUT6"
        Me.HelpProvider1.SetShowHelp(Me.PanelDUT6, True)
        Me.PanelDUT6.Size = New System.Drawing.Size(280, 81)
        Me.PanelDUT6.TabIndex = 1
        '
        'GroupBoxPort2
        '
        Me.GroupBoxPort2.BackColor = System.Drawing.Color.White
        Me.GroupBoxPort2.Controls.Add(Me.PanelTP2)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxPort2, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxPort2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxPort2.Location = New System.Drawing.Point(86, 197)
        Me.GroupBoxPort2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort2.Name = "GroupBoxPort2"
        Me.GroupBoxPort2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxPort2, True)
        Me.GroupBoxPort2.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxPort2.TabIndex = 2
        Me.GroupBoxPort2.TabStop = False
        Me.GroupBoxPort2.Text = "Port 2 Test Port and Cable Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxPort2, "A cascade of models for the cables and test ports on port 2." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelTP2
        '
        Me.PanelTP2.AutoScroll = True
        Me.PanelTP2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelTP2, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelTP2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelTP2.Location = New System.Drawing.Point(2, 15)
        Me.PanelTP2.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelTP2.Name = "PanelTP2"
        Me.HelpProvider1.SetShowHelp(Me.PanelTP2, True)
        Me.PanelTP2.Size = New System.Drawing.Size(280, 81)
        Me.PanelTP2.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.PanelTP2, "Press F1 for help.Press F1 for help.")
        '
        'ComboBoxPort
        '
        Me.ComboBoxPort.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ComboBoxPort, "50")
        Me.HelpProvider1.SetHelpNavigator(Me.ComboBoxPort, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ComboBoxPort.Location = New System.Drawing.Point(124, 165)
        Me.ComboBoxPort.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxPort.Name = "ComboBoxPort"
        Me.HelpProvider1.SetShowHelp(Me.ComboBoxPort, True)
        Me.ComboBoxPort.Size = New System.Drawing.Size(216, 21)
        Me.ComboBoxPort.TabIndex = 33
        Me.ComboBoxPort.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ComboBoxPort, "Press F1 for help.")
        '
        'GroupBoxPort7
        '
        Me.GroupBoxPort7.BackColor = System.Drawing.Color.White
        Me.GroupBoxPort7.Controls.Add(Me.PanelTP7)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxPort7, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxPort7, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxPort7.Location = New System.Drawing.Point(86, 197)
        Me.GroupBoxPort7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort7.Name = "GroupBoxPort7"
        Me.GroupBoxPort7.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxPort7, True)
        Me.GroupBoxPort7.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxPort7.TabIndex = 2
        Me.GroupBoxPort7.TabStop = False
        Me.GroupBoxPort7.Text = "Port 7 Cable and Test Port Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxPort7, "A cascade of models for the cables and test ports on port 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelTP7
        '
        Me.PanelTP7.AutoScroll = True
        Me.PanelTP7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelTP7, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelTP7, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelTP7.Location = New System.Drawing.Point(2, 15)
        Me.PanelTP7.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelTP7.Name = "PanelTP7"
        Me.HelpProvider1.SetShowHelp(Me.PanelTP7, True)
        Me.PanelTP7.Size = New System.Drawing.Size(280, 81)
        Me.PanelTP7.TabIndex = 0
        '
        'GroupBoxPort4
        '
        Me.GroupBoxPort4.BackColor = System.Drawing.Color.White
        Me.GroupBoxPort4.Controls.Add(Me.PanelTP4)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxPort4, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxPort4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxPort4.Location = New System.Drawing.Point(86, 197)
        Me.GroupBoxPort4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort4.Name = "GroupBoxPort4"
        Me.GroupBoxPort4.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxPort4, True)
        Me.GroupBoxPort4.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxPort4.TabIndex = 2
        Me.GroupBoxPort4.TabStop = False
        Me.GroupBoxPort4.Text = "Port 4 Cable and Test Port Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxPort4, "A cascade of models for the cables and test ports on port 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelTP4
        '
        Me.PanelTP4.AutoScroll = True
        Me.PanelTP4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelTP4, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelTP4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelTP4.Location = New System.Drawing.Point(2, 15)
        Me.PanelTP4.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelTP4.Name = "PanelTP4"
        Me.HelpProvider1.SetShowHelp(Me.PanelTP4, True)
        Me.PanelTP4.Size = New System.Drawing.Size(280, 81)
        Me.PanelTP4.TabIndex = 0
        '
        'GroupBoxPort5
        '
        Me.GroupBoxPort5.BackColor = System.Drawing.Color.White
        Me.GroupBoxPort5.Controls.Add(Me.PanelTP5)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxPort5, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxPort5, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxPort5.Location = New System.Drawing.Point(86, 197)
        Me.GroupBoxPort5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort5.Name = "GroupBoxPort5"
        Me.GroupBoxPort5.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxPort5, True)
        Me.GroupBoxPort5.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxPort5.TabIndex = 2
        Me.GroupBoxPort5.TabStop = False
        Me.GroupBoxPort5.Text = "Port 5 Cable and Test Port Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxPort5, "A cascade of models for the cables and test ports on port 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelTP5
        '
        Me.PanelTP5.AutoScroll = True
        Me.PanelTP5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelTP5, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelTP5, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelTP5.Location = New System.Drawing.Point(2, 15)
        Me.PanelTP5.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelTP5.Name = "PanelTP5"
        Me.HelpProvider1.SetShowHelp(Me.PanelTP5, True)
        Me.PanelTP5.Size = New System.Drawing.Size(280, 81)
        Me.PanelTP5.TabIndex = 0
        '
        'GroupBoxPort1
        '
        Me.GroupBoxPort1.BackColor = System.Drawing.Color.White
        Me.GroupBoxPort1.Controls.Add(Me.PanelTP1)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxPort1, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxPort1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxPort1.Location = New System.Drawing.Point(86, 197)
        Me.GroupBoxPort1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort1.Name = "GroupBoxPort1"
        Me.GroupBoxPort1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxPort1, True)
        Me.GroupBoxPort1.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxPort1.TabIndex = 1
        Me.GroupBoxPort1.TabStop = False
        Me.GroupBoxPort1.Text = "Port 1 Cable and Test Port Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxPort1, "A cascade of models for the cables and test ports on port 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'PanelTP1
        '
        Me.PanelTP1.AutoScroll = True
        Me.PanelTP1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelTP1, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelTP1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelTP1.Location = New System.Drawing.Point(2, 15)
        Me.PanelTP1.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelTP1.Name = "PanelTP1"
        Me.HelpProvider1.SetShowHelp(Me.PanelTP1, True)
        Me.PanelTP1.Size = New System.Drawing.Size(280, 81)
        Me.PanelTP1.TabIndex = 0
        '
        'VNADataType
        '
        Me.VNADataType.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.VNADataType, "50")
        Me.HelpProvider1.SetHelpNavigator(Me.VNADataType, System.Windows.Forms.HelpNavigator.TopicId)
        Me.VNADataType.Items.AddRange(New Object() {"Vector network analyzer measuring scattering parameters", "Vector network analyzer measuring wave parameters", "Large-signal network analyzer measuring wave parameters"})
        Me.VNADataType.Location = New System.Drawing.Point(176, 120)
        Me.VNADataType.Margin = New System.Windows.Forms.Padding(2)
        Me.VNADataType.Name = "VNADataType"
        Me.HelpProvider1.SetShowHelp(Me.VNADataType, True)
        Me.VNADataType.Size = New System.Drawing.Size(353, 21)
        Me.VNADataType.TabIndex = 32
        Me.VNADataType.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.VNADataType, "Choose the type of network analyzer." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'CalibrationEngine
        '
        Me.CalibrationEngine.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.CalibrationEngine, "9")
        Me.HelpProvider1.SetHelpNavigator(Me.CalibrationEngine, System.Windows.Forms.HelpNavigator.TopicId)
        Me.HelpProvider1.SetHelpString(Me.CalibrationEngine, "")
        Me.CalibrationEngine.Location = New System.Drawing.Point(176, 72)
        Me.CalibrationEngine.Margin = New System.Windows.Forms.Padding(2)
        Me.CalibrationEngine.Name = "CalibrationEngine"
        Me.HelpProvider1.SetShowHelp(Me.CalibrationEngine, True)
        Me.CalibrationEngine.Size = New System.Drawing.Size(353, 21)
        Me.CalibrationEngine.TabIndex = 0
        Me.CalibrationEngine.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.CalibrationEngine, "Choose the calibration engine." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'VNANumberOfPorts
        '
        Me.VNANumberOfPorts.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.VNANumberOfPorts, "50")
        Me.HelpProvider1.SetHelpNavigator(Me.VNANumberOfPorts, System.Windows.Forms.HelpNavigator.TopicId)
        Me.VNANumberOfPorts.Items.AddRange(New Object() {"Two-port network analyzer", "One-port network analyzer", "Three-port network analyzer", "Four-port network analyzer", "Five-port network analyzer", "Six-port network analyzer", "Seven-port network analyzer", "Eight-port network analyzer"})
        Me.VNANumberOfPorts.Location = New System.Drawing.Point(176, 96)
        Me.VNANumberOfPorts.Margin = New System.Windows.Forms.Padding(2)
        Me.VNANumberOfPorts.Name = "VNANumberOfPorts"
        Me.HelpProvider1.SetShowHelp(Me.VNANumberOfPorts, True)
        Me.VNANumberOfPorts.Size = New System.Drawing.Size(353, 21)
        Me.VNANumberOfPorts.TabIndex = 0
        Me.VNANumberOfPorts.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.VNANumberOfPorts, "Choose the number of ports of the network analyzer." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'GroupBoxPort8
        '
        Me.GroupBoxPort8.BackColor = System.Drawing.Color.White
        Me.GroupBoxPort8.Controls.Add(Me.PanelTP8)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxPort8, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxPort8, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxPort8.Location = New System.Drawing.Point(86, 197)
        Me.GroupBoxPort8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort8.Name = "GroupBoxPort8"
        Me.GroupBoxPort8.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxPort8, True)
        Me.GroupBoxPort8.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxPort8.TabIndex = 2
        Me.GroupBoxPort8.TabStop = False
        Me.GroupBoxPort8.Text = "Port 8 Cable and Test Port Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxPort8, "A cascade of models for the cables and test ports on port 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelTP8
        '
        Me.PanelTP8.AutoScroll = True
        Me.PanelTP8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelTP8, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelTP8, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelTP8.Location = New System.Drawing.Point(2, 15)
        Me.PanelTP8.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelTP8.Name = "PanelTP8"
        Me.HelpProvider1.SetShowHelp(Me.PanelTP8, True)
        Me.PanelTP8.Size = New System.Drawing.Size(280, 81)
        Me.PanelTP8.TabIndex = 0
        '
        'GroupBoxPort6
        '
        Me.GroupBoxPort6.BackColor = System.Drawing.Color.White
        Me.GroupBoxPort6.Controls.Add(Me.PanelTP6)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxPort6, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxPort6, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxPort6.Location = New System.Drawing.Point(86, 197)
        Me.GroupBoxPort6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort6.Name = "GroupBoxPort6"
        Me.GroupBoxPort6.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxPort6, True)
        Me.GroupBoxPort6.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxPort6.TabIndex = 2
        Me.GroupBoxPort6.TabStop = False
        Me.GroupBoxPort6.Text = "Port 6 Cable and Test Port Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxPort6, "A cascade of models for the cables and test ports on port 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelTP6
        '
        Me.PanelTP6.AutoScroll = True
        Me.PanelTP6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelTP6, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelTP6, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelTP6.Location = New System.Drawing.Point(2, 15)
        Me.PanelTP6.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelTP6.Name = "PanelTP6"
        Me.HelpProvider1.SetShowHelp(Me.PanelTP6, True)
        Me.PanelTP6.Size = New System.Drawing.Size(280, 81)
        Me.PanelTP6.TabIndex = 0
        '
        'GroupBoxPort3
        '
        Me.GroupBoxPort3.BackColor = System.Drawing.Color.White
        Me.GroupBoxPort3.Controls.Add(Me.PanelTP3)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxPort3, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxPort3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxPort3.Location = New System.Drawing.Point(86, 197)
        Me.GroupBoxPort3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxPort3.Name = "GroupBoxPort3"
        Me.GroupBoxPort3.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxPort3, True)
        Me.GroupBoxPort3.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxPort3.TabIndex = 2
        Me.GroupBoxPort3.TabStop = False
        Me.GroupBoxPort3.Text = "Port 3 Cable and Test Port Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxPort3, "A cascade of models for the cables and test ports on port 1." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelTP3
        '
        Me.PanelTP3.AutoScroll = True
        Me.PanelTP3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelTP3, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelTP3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelTP3.Location = New System.Drawing.Point(2, 15)
        Me.PanelTP3.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelTP3.Name = "PanelTP3"
        Me.HelpProvider1.SetShowHelp(Me.PanelTP3, True)
        Me.PanelTP3.Size = New System.Drawing.Size(280, 81)
        Me.PanelTP3.TabIndex = 0
        '
        'GroupBoxDUT3
        '
        Me.GroupBoxDUT3.BackColor = System.Drawing.Color.White
        Me.GroupBoxDUT3.Controls.Add(Me.PanelDUT3)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxDUT3, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxDUT3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxDUT3.Location = New System.Drawing.Point(86, 323)
        Me.GroupBoxDUT3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT3.Name = "GroupBoxDUT3"
        Me.GroupBoxDUT3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxDUT3, True)
        Me.GroupBoxDUT3.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxDUT3.TabIndex = 31
        Me.GroupBoxDUT3.TabStop = False
        Me.GroupBoxDUT3.Text = "Port 3 DUT Port and Cable Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDUT3, "A cascade of models for the cables and test ports on port 2." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelDUT3
        '
        Me.PanelDUT3.AutoScroll = True
        Me.PanelDUT3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelDUT3, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelDUT3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelDUT3.Location = New System.Drawing.Point(2, 15)
        Me.PanelDUT3.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelDUT3.Name = "PanelDUT3"
        Me.HelpProvider1.SetShowHelp(Me.PanelDUT3, True)
        Me.PanelDUT3.Size = New System.Drawing.Size(280, 81)
        Me.PanelDUT3.TabIndex = 1
        '
        'GroupBoxDUT2
        '
        Me.GroupBoxDUT2.BackColor = System.Drawing.Color.White
        Me.GroupBoxDUT2.Controls.Add(Me.PanelDUT2)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBoxDUT2, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBoxDUT2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBoxDUT2.Location = New System.Drawing.Point(86, 323)
        Me.GroupBoxDUT2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT2.Name = "GroupBoxDUT2"
        Me.GroupBoxDUT2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBoxDUT2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.GroupBoxDUT2, True)
        Me.GroupBoxDUT2.Size = New System.Drawing.Size(284, 98)
        Me.GroupBoxDUT2.TabIndex = 30
        Me.GroupBoxDUT2.TabStop = False
        Me.GroupBoxDUT2.Text = "Port 2 DUT Port and Cable Models"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDUT2, "A cascade of models for the cables and test ports on port 2." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These models may b" & _
                "e set to the identity model if you wish to ignore them.")
        '
        'PanelDUT2
        '
        Me.PanelDUT2.AutoScroll = True
        Me.PanelDUT2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.PanelDUT2, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.PanelDUT2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PanelDUT2.Location = New System.Drawing.Point(2, 15)
        Me.PanelDUT2.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelDUT2.Name = "PanelDUT2"
        Me.HelpProvider1.SetShowHelp(Me.PanelDUT2, True)
        Me.PanelDUT2.Size = New System.Drawing.Size(280, 81)
        Me.PanelDUT2.TabIndex = 1
        '
        'PictureBox1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PictureBox1, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.PictureBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(2, 5)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.HelpProvider1.SetShowHelp(Me.PictureBox1, True)
        Me.PictureBox1.Size = New System.Drawing.Size(699, 441)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 31
        Me.PictureBox1.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage2, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.TabPage2, True)
        Me.TabPage2.Size = New System.Drawing.Size(712, 455)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Repeat calibration"
        Me.ToolTip1.SetToolTip(Me.TabPage2, "Optional repeat (after) calibration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.TabPage2.ToolTipText = "Repeat calibration (optional)"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox6, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox6, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox6.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox6, True)
        Me.GroupBox6.Size = New System.Drawing.Size(708, 451)
        Me.GroupBox6.TabIndex = 27
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Calibration standards and measurements for repeat calibration (optional)"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage3, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage3.Name = "TabPage3"
        Me.HelpProvider1.SetShowHelp(Me.TabPage3, True)
        Me.TabPage3.Size = New System.Drawing.Size(712, 455)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "DUTs"
        Me.ToolTip1.SetToolTip(Me.TabPage3, "The list of DUTs that will be calibrated after the calibration is run" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 " & _
                "for help.")
        Me.TabPage3.ToolTipText = "The list of DUTs that will be calibrated after the calibration is run"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox7, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox7, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox7.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox7, True)
        Me.GroupBox7.Size = New System.Drawing.Size(712, 455)
        Me.GroupBox7.TabIndex = 28
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "DUT measurements"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Button2)
        Me.TabPage4.Controls.Add(Me.Button1)
        Me.TabPage4.Controls.Add(Me.GroupBox11)
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage4, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage4.Name = "TabPage4"
        Me.HelpProvider1.SetShowHelp(Me.TabPage4, True)
        Me.TabPage4.Size = New System.Drawing.Size(712, 455)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Post processors"
        Me.ToolTip1.SetToolTip(Me.TabPage4, "A list of the post-porcessors used in conjunction with this calibration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 fo" & _
                "r help.")
        Me.TabPage4.ToolTipText = "A list of the post-porcessors used in conjunction with this calibration"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(68, 407)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(278, 29)
        Me.Button1.TabIndex = 30
        Me.Button1.Text = "Run all post processors"
        Me.ToolTip1.SetToolTip(Me.Button1, "Runs all of the post processors in the list.")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox11, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox11, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox11.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox11, True)
        Me.GroupBox11.Size = New System.Drawing.Size(712, 403)
        Me.GroupBox11.TabIndex = 29
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Post processors and combine processors"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.MeasurementNotes)
        Me.TabPage6.Controls.Add(Me.CalKitDescription)
        Me.TabPage6.Controls.Add(Me.CalibrationEngineDescription)
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage6, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage6, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage6.Name = "TabPage6"
        Me.HelpProvider1.SetShowHelp(Me.TabPage6, True)
        Me.TabPage6.Size = New System.Drawing.Size(712, 455)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Documentation"
        Me.ToolTip1.SetToolTip(Me.TabPage6, "Documentation for the calibration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.TabPage6.ToolTipText = "Documentation for the calibration"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'MeasurementNotes
        '
        Me.MeasurementNotes.Controls.Add(Me.MeasurementNotesTextBox)
        Me.MeasurementNotes.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HelpProvider1.SetHelpKeyword(Me.MeasurementNotes, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.MeasurementNotes, System.Windows.Forms.HelpNavigator.TopicId)
        Me.MeasurementNotes.Location = New System.Drawing.Point(0, 314)
        Me.MeasurementNotes.Margin = New System.Windows.Forms.Padding(2)
        Me.MeasurementNotes.Name = "MeasurementNotes"
        Me.MeasurementNotes.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.MeasurementNotes, True)
        Me.MeasurementNotes.Size = New System.Drawing.Size(712, 141)
        Me.MeasurementNotes.TabIndex = 2
        Me.MeasurementNotes.TabStop = False
        Me.MeasurementNotes.Tag = ""
        Me.MeasurementNotes.Text = "Measurement notes"
        Me.ToolTip1.SetToolTip(Me.MeasurementNotes, "Measurement notes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'MeasurementNotesTextBox
        '
        Me.MeasurementNotesTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.MeasurementNotesTextBox, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.MeasurementNotesTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.MeasurementNotesTextBox.Location = New System.Drawing.Point(2, 15)
        Me.MeasurementNotesTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.MeasurementNotesTextBox.Multiline = True
        Me.MeasurementNotesTextBox.Name = "MeasurementNotesTextBox"
        Me.MeasurementNotesTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.HelpProvider1.SetShowHelp(Me.MeasurementNotesTextBox, True)
        Me.MeasurementNotesTextBox.Size = New System.Drawing.Size(708, 124)
        Me.MeasurementNotesTextBox.TabIndex = 2
        Me.MeasurementNotesTextBox.Tag = "MenuItemNew"
        Me.ToolTip1.SetToolTip(Me.MeasurementNotesTextBox, "Measurement notes")
        '
        'CalKitDescription
        '
        Me.CalKitDescription.Controls.Add(Me.CalKitTextBox)
        Me.HelpProvider1.SetHelpKeyword(Me.CalKitDescription, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.CalKitDescription, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CalKitDescription.Location = New System.Drawing.Point(1, 151)
        Me.CalKitDescription.Margin = New System.Windows.Forms.Padding(2)
        Me.CalKitDescription.Name = "CalKitDescription"
        Me.CalKitDescription.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.CalKitDescription, True)
        Me.CalKitDescription.Size = New System.Drawing.Size(703, 159)
        Me.CalKitDescription.TabIndex = 1
        Me.CalKitDescription.TabStop = False
        Me.CalKitDescription.Tag = ""
        Me.CalKitDescription.Text = "Calibration-kit description"
        Me.ToolTip1.SetToolTip(Me.CalKitDescription, "Calibration-kit description" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'CalKitTextBox
        '
        Me.CalKitTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.CalKitTextBox, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.CalKitTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CalKitTextBox.Location = New System.Drawing.Point(2, 15)
        Me.CalKitTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.CalKitTextBox.Multiline = True
        Me.CalKitTextBox.Name = "CalKitTextBox"
        Me.CalKitTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.HelpProvider1.SetShowHelp(Me.CalKitTextBox, True)
        Me.CalKitTextBox.Size = New System.Drawing.Size(699, 142)
        Me.CalKitTextBox.TabIndex = 1
        Me.CalKitTextBox.Tag = "MenuItemNew"
        Me.ToolTip1.SetToolTip(Me.CalKitTextBox, "Calibration-kit description")
        '
        'CalibrationEngineDescription
        '
        Me.CalibrationEngineDescription.Controls.Add(Me.CalibrationEngineDescriptionTextBox)
        Me.CalibrationEngineDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpProvider1.SetHelpKeyword(Me.CalibrationEngineDescription, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.CalibrationEngineDescription, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CalibrationEngineDescription.Location = New System.Drawing.Point(0, 0)
        Me.CalibrationEngineDescription.Margin = New System.Windows.Forms.Padding(2)
        Me.CalibrationEngineDescription.Name = "CalibrationEngineDescription"
        Me.CalibrationEngineDescription.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.CalibrationEngineDescription, True)
        Me.CalibrationEngineDescription.Size = New System.Drawing.Size(712, 144)
        Me.CalibrationEngineDescription.TabIndex = 0
        Me.CalibrationEngineDescription.TabStop = False
        Me.CalibrationEngineDescription.Tag = ""
        Me.CalibrationEngineDescription.Text = "Calibration-engine description"
        Me.ToolTip1.SetToolTip(Me.CalibrationEngineDescription, "Calibration-engine description" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'CalibrationEngineDescriptionTextBox
        '
        Me.CalibrationEngineDescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.CalibrationEngineDescriptionTextBox, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.CalibrationEngineDescriptionTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CalibrationEngineDescriptionTextBox.Location = New System.Drawing.Point(2, 15)
        Me.CalibrationEngineDescriptionTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.CalibrationEngineDescriptionTextBox.Multiline = True
        Me.CalibrationEngineDescriptionTextBox.Name = "CalibrationEngineDescriptionTextBox"
        Me.CalibrationEngineDescriptionTextBox.ReadOnly = True
        Me.CalibrationEngineDescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.HelpProvider1.SetShowHelp(Me.CalibrationEngineDescriptionTextBox, True)
        Me.CalibrationEngineDescriptionTextBox.Size = New System.Drawing.Size(708, 127)
        Me.CalibrationEngineDescriptionTextBox.TabIndex = 0
        Me.CalibrationEngineDescriptionTextBox.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.CalibrationEngineDescriptionTextBox, "Calibration-engine description")
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.LSNA_Before_After)
        Me.TabPage7.Controls.Add(Me.AfterPowerPhaseCalibrationBox)
        Me.TabPage7.Controls.Add(Me.BeforePowerPhaseCalibrationBox)
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage7, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage7, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage7.Name = "TabPage7"
        Me.HelpProvider1.SetShowHelp(Me.TabPage7, True)
        Me.TabPage7.Size = New System.Drawing.Size(712, 455)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "LSNA"
        Me.ToolTip1.SetToolTip(Me.TabPage7, "LSNA power and phase calibrations" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.TabPage7.ToolTipText = "LSNA power and phase calibrations"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'LSNA_Before_After
        '
        Me.LSNA_Before_After.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LSNA_Before_After.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.LSNA_Before_After, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.LSNA_Before_After, System.Windows.Forms.HelpNavigator.TopicId)
        Me.LSNA_Before_After.Items.AddRange(New Object() {"Main power/phase calibration", "Repeat power/phase calibration (optional)"})
        Me.LSNA_Before_After.Location = New System.Drawing.Point(201, 13)
        Me.LSNA_Before_After.Margin = New System.Windows.Forms.Padding(2)
        Me.LSNA_Before_After.Name = "LSNA_Before_After"
        Me.HelpProvider1.SetShowHelp(Me.LSNA_Before_After, True)
        Me.LSNA_Before_After.Size = New System.Drawing.Size(277, 24)
        Me.LSNA_Before_After.TabIndex = 2
        Me.LSNA_Before_After.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.LSNA_Before_After, "Select the main or repeat power and phase calibration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'AfterPowerPhaseCalibrationBox
        '
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.AfterEfficiencyBox)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.HPR_Port_Label)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.PM_Port_Label)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.GroupBox8)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.GroupBox12)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.GroupBox13)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.GroupBox14)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.GroupBox15)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.GroupBox16)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.GroupBox17)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.AfterPMAdaptBox)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.PictureBox2)
        Me.AfterPowerPhaseCalibrationBox.Controls.Add(Me.PictureBox4)
        Me.AfterPowerPhaseCalibrationBox.Location = New System.Drawing.Point(4, 41)
        Me.AfterPowerPhaseCalibrationBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPowerPhaseCalibrationBox.Name = "AfterPowerPhaseCalibrationBox"
        Me.AfterPowerPhaseCalibrationBox.Padding = New System.Windows.Forms.Padding(2)
        Me.AfterPowerPhaseCalibrationBox.Size = New System.Drawing.Size(698, 408)
        Me.AfterPowerPhaseCalibrationBox.TabIndex = 1
        Me.AfterPowerPhaseCalibrationBox.TabStop = False
        Me.AfterPowerPhaseCalibrationBox.Tag = ""
        Me.AfterPowerPhaseCalibrationBox.Text = "Repeat power and phase calibration"
        Me.ToolTip1.SetToolTip(Me.AfterPowerPhaseCalibrationBox, "Repeat power and phase calibbrations")
        '
        'AfterEfficiencyBox
        '
        Me.AfterEfficiencyBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.AfterEfficiencyBox, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.AfterEfficiencyBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AfterEfficiencyBox.Location = New System.Drawing.Point(587, 17)
        Me.AfterEfficiencyBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterEfficiencyBox.Name = "AfterEfficiencyBox"
        Me.AfterEfficiencyBox.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.AfterEfficiencyBox, True)
        Me.AfterEfficiencyBox.Size = New System.Drawing.Size(100, 88)
        Me.AfterEfficiencyBox.TabIndex = 13
        Me.AfterEfficiencyBox.TabStop = False
        Me.AfterEfficiencyBox.Tag = "MenuItem"
        Me.AfterEfficiencyBox.Text = "PM efficiency"
        Me.ToolTip1.SetToolTip(Me.AfterEfficiencyBox, "The power measured by the power meter in a1 of a .w1p file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'HPR_Port_Label
        '
        Me.HPR_Port_Label.AutoSize = True
        Me.HPR_Port_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HPR_Port_Label.Location = New System.Drawing.Point(121, 265)
        Me.HPR_Port_Label.Name = "HPR_Port_Label"
        Me.HPR_Port_Label.Size = New System.Drawing.Size(46, 17)
        Me.HPR_Port_Label.TabIndex = 10
        Me.HPR_Port_Label.Tag = "MenuItem"
        Me.HPR_Port_Label.Text = "Port 1"
        Me.ToolTip1.SetToolTip(Me.HPR_Port_Label, "Port gets set in before power-meter calibration.")
        '
        'PM_Port_Label
        '
        Me.PM_Port_Label.AutoSize = True
        Me.PM_Port_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PM_Port_Label.Location = New System.Drawing.Point(121, 66)
        Me.PM_Port_Label.Name = "PM_Port_Label"
        Me.PM_Port_Label.Size = New System.Drawing.Size(46, 17)
        Me.PM_Port_Label.TabIndex = 9
        Me.PM_Port_Label.Tag = "MenuItem"
        Me.PM_Port_Label.Text = "Port 1"
        Me.ToolTip1.SetToolTip(Me.PM_Port_Label, "Port gets set in before power-meter calibration.")
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox8.Controls.Add(Me.AfterPanelHPRMeasurement)
        Me.GroupBox8.Location = New System.Drawing.Point(9, 291)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(100, 98)
        Me.GroupBox8.TabIndex = 8
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Tag = "MenuItem"
        Me.GroupBox8.Text = "Raw meas."
        Me.ToolTip1.SetToolTip(Me.GroupBox8, "The raw a1 and b1 in a .wnp file measured during the phase calibration.")
        '
        'AfterPanelHPRMeasurement
        '
        Me.AfterPanelHPRMeasurement.AutoScroll = True
        Me.AfterPanelHPRMeasurement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfterPanelHPRMeasurement.Location = New System.Drawing.Point(2, 15)
        Me.AfterPanelHPRMeasurement.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPanelHPRMeasurement.Name = "AfterPanelHPRMeasurement"
        Me.AfterPanelHPRMeasurement.Size = New System.Drawing.Size(96, 81)
        Me.AfterPanelHPRMeasurement.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.AfterPanelHPRMeasurement, "The raw a1 and b1 in a .wnp file measured during the phase calibration.")
        '
        'GroupBox12
        '
        Me.GroupBox12.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox12.Controls.Add(Me.AfterPanelPMMeasurement)
        Me.GroupBox12.Location = New System.Drawing.Point(9, 94)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Size = New System.Drawing.Size(100, 98)
        Me.GroupBox12.TabIndex = 7
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Tag = "MenuItem"
        Me.GroupBox12.Text = "Raw meas."
        Me.ToolTip1.SetToolTip(Me.GroupBox12, "The raw a1 and b1 in a .wnp file measured during the power calibration.")
        '
        'AfterPanelPMMeasurement
        '
        Me.AfterPanelPMMeasurement.AutoScroll = True
        Me.AfterPanelPMMeasurement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfterPanelPMMeasurement.Location = New System.Drawing.Point(2, 15)
        Me.AfterPanelPMMeasurement.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPanelPMMeasurement.Name = "AfterPanelPMMeasurement"
        Me.AfterPanelPMMeasurement.Size = New System.Drawing.Size(96, 81)
        Me.AfterPanelPMMeasurement.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.AfterPanelPMMeasurement, "The raw a1 and b1 in a .wnp file measured during the power calibration.")
        '
        'GroupBox13
        '
        Me.GroupBox13.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox13.Controls.Add(Me.AfterPanelHPR)
        Me.GroupBox13.Location = New System.Drawing.Point(587, 291)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Size = New System.Drawing.Size(100, 98)
        Me.GroupBox13.TabIndex = 6
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Tag = "MenuItem"
        Me.GroupBox13.Text = "HPR phases"
        Me.ToolTip1.SetToolTip(Me.GroupBox13, "The signal generated by the phase reference in a1 of a .w1p file.")
        '
        'AfterPanelHPR
        '
        Me.AfterPanelHPR.AutoScroll = True
        Me.AfterPanelHPR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfterPanelHPR.Location = New System.Drawing.Point(2, 15)
        Me.AfterPanelHPR.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPanelHPR.Name = "AfterPanelHPR"
        Me.AfterPanelHPR.Size = New System.Drawing.Size(96, 81)
        Me.AfterPanelHPR.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.AfterPanelHPR, "The signal generated by the phase reference in a1 of a .w1p file.")
        '
        'GroupBox14
        '
        Me.GroupBox14.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox14.Controls.Add(Me.AfterPanelPM)
        Me.GroupBox14.Location = New System.Drawing.Point(587, 109)
        Me.GroupBox14.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Size = New System.Drawing.Size(100, 98)
        Me.GroupBox14.TabIndex = 5
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Tag = "MenuItem"
        Me.GroupBox14.Text = "PM reading"
        Me.ToolTip1.SetToolTip(Me.GroupBox14, "The power measured by the power meter in a1 of a .w1p file.")
        '
        'AfterPanelPM
        '
        Me.AfterPanelPM.AutoScroll = True
        Me.AfterPanelPM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfterPanelPM.Location = New System.Drawing.Point(2, 15)
        Me.AfterPanelPM.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPanelPM.Name = "AfterPanelPM"
        Me.AfterPanelPM.Size = New System.Drawing.Size(96, 81)
        Me.AfterPanelPM.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.AfterPanelPM, "The power measured by the power meter in a1 of a .w1p file.")
        '
        'GroupBox15
        '
        Me.GroupBox15.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox15.Controls.Add(Me.AfterPanelHPRMismatch)
        Me.GroupBox15.Location = New System.Drawing.Point(438, 291)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox15.Size = New System.Drawing.Size(140, 98)
        Me.GroupBox15.TabIndex = 4
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Tag = "MenuItem"
        Me.GroupBox15.Text = "HPR mismatch"
        Me.ToolTip1.SetToolTip(Me.GroupBox15, "The phase-reference mismatch in S11. S12=1 and S21=S22=0.")
        '
        'AfterPanelHPRMismatch
        '
        Me.AfterPanelHPRMismatch.AutoScroll = True
        Me.AfterPanelHPRMismatch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfterPanelHPRMismatch.Location = New System.Drawing.Point(2, 15)
        Me.AfterPanelHPRMismatch.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPanelHPRMismatch.Name = "AfterPanelHPRMismatch"
        Me.AfterPanelHPRMismatch.Size = New System.Drawing.Size(136, 81)
        Me.AfterPanelHPRMismatch.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.AfterPanelHPRMismatch, "The phase-reference mismatch in S11. S12=1 and S21=S22=0.")
        '
        'GroupBox16
        '
        Me.GroupBox16.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox16.Controls.Add(Me.AfterPanelPMMismatch)
        Me.GroupBox16.Location = New System.Drawing.Point(438, 94)
        Me.GroupBox16.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox16.Size = New System.Drawing.Size(140, 98)
        Me.GroupBox16.TabIndex = 3
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Tag = "MenuItem"
        Me.GroupBox16.Text = "Power-meter mismatch"
        Me.ToolTip1.SetToolTip(Me.GroupBox16, "The power-meter mismatch in S11. S21=1 and S12=S22=0.")
        '
        'AfterPanelPMMismatch
        '
        Me.AfterPanelPMMismatch.AutoScroll = True
        Me.AfterPanelPMMismatch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfterPanelPMMismatch.Location = New System.Drawing.Point(2, 15)
        Me.AfterPanelPMMismatch.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPanelPMMismatch.Name = "AfterPanelPMMismatch"
        Me.AfterPanelPMMismatch.Size = New System.Drawing.Size(136, 81)
        Me.AfterPanelPMMismatch.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.AfterPanelPMMismatch, "The power-meter mismatch in S11. S21=1 and S12=S22=0.")
        '
        'GroupBox17
        '
        Me.GroupBox17.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox17.Controls.Add(Me.AfterPanelHPRAdapter)
        Me.GroupBox17.Location = New System.Drawing.Point(214, 291)
        Me.GroupBox17.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox17.Size = New System.Drawing.Size(159, 98)
        Me.GroupBox17.TabIndex = 2
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Tag = "MenuItem"
        Me.GroupBox17.Text = "Phase-reference adapter"
        Me.ToolTip1.SetToolTip(Me.GroupBox17, "The adapter used during the phase calibration.")
        '
        'AfterPanelHPRAdapter
        '
        Me.AfterPanelHPRAdapter.AutoScroll = True
        Me.AfterPanelHPRAdapter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfterPanelHPRAdapter.Location = New System.Drawing.Point(2, 15)
        Me.AfterPanelHPRAdapter.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPanelHPRAdapter.Name = "AfterPanelHPRAdapter"
        Me.AfterPanelHPRAdapter.Size = New System.Drawing.Size(155, 81)
        Me.AfterPanelHPRAdapter.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.AfterPanelHPRAdapter, "The adapter used during the phase calibration.")
        '
        'AfterPMAdaptBox
        '
        Me.AfterPMAdaptBox.BackColor = System.Drawing.SystemColors.Window
        Me.AfterPMAdaptBox.Controls.Add(Me.AfterPanelPMAdapter)
        Me.AfterPMAdaptBox.Location = New System.Drawing.Point(214, 94)
        Me.AfterPMAdaptBox.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPMAdaptBox.Name = "AfterPMAdaptBox"
        Me.AfterPMAdaptBox.Padding = New System.Windows.Forms.Padding(2)
        Me.AfterPMAdaptBox.Size = New System.Drawing.Size(159, 98)
        Me.AfterPMAdaptBox.TabIndex = 1
        Me.AfterPMAdaptBox.TabStop = False
        Me.AfterPMAdaptBox.Tag = "MenuItem"
        Me.AfterPMAdaptBox.Text = "Power-meter adapter"
        Me.ToolTip1.SetToolTip(Me.AfterPMAdaptBox, "The adapter used during the power calibration.")
        '
        'AfterPanelPMAdapter
        '
        Me.AfterPanelPMAdapter.AutoScroll = True
        Me.AfterPanelPMAdapter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfterPanelPMAdapter.Location = New System.Drawing.Point(2, 15)
        Me.AfterPanelPMAdapter.Margin = New System.Windows.Forms.Padding(2)
        Me.AfterPanelPMAdapter.Name = "AfterPanelPMAdapter"
        Me.AfterPanelPMAdapter.Size = New System.Drawing.Size(155, 81)
        Me.AfterPanelPMAdapter.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.AfterPanelPMAdapter, "The adapter used during the power calibration.")
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.InitialImage = CType(resources.GetObject("PictureBox2.InitialImage"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(4, 15)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(688, 388)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'PictureBox4
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PictureBox4, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.PictureBox4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(4, 15)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox4.Name = "PictureBox4"
        Me.HelpProvider1.SetShowHelp(Me.PictureBox4, True)
        Me.PictureBox4.Size = New System.Drawing.Size(688, 388)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 14
        Me.PictureBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox4, "Press F1 for help.")
        '
        'BeforePowerPhaseCalibrationBox
        '
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforeEfficiencyBox)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.PM_Port)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.HPR_Port)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforeHPRMeasurement)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforePMMeasurement)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforeHPRAmplitude)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforePMAmplitude)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforeHPRMismatch)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforePMMismatch)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforeHPRAdaptBox)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforePMAdaptBox)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.BeforePowerAdapt)
        Me.BeforePowerPhaseCalibrationBox.Controls.Add(Me.PictureBox3)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePowerPhaseCalibrationBox, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePowerPhaseCalibrationBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePowerPhaseCalibrationBox.Location = New System.Drawing.Point(4, 41)
        Me.BeforePowerPhaseCalibrationBox.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePowerPhaseCalibrationBox.Name = "BeforePowerPhaseCalibrationBox"
        Me.BeforePowerPhaseCalibrationBox.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforePowerPhaseCalibrationBox, True)
        Me.BeforePowerPhaseCalibrationBox.Size = New System.Drawing.Size(698, 408)
        Me.BeforePowerPhaseCalibrationBox.TabIndex = 0
        Me.BeforePowerPhaseCalibrationBox.TabStop = False
        Me.BeforePowerPhaseCalibrationBox.Text = "Main power and phase calibration"
        Me.ToolTip1.SetToolTip(Me.BeforePowerPhaseCalibrationBox, "Main power and phase calibrations" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforeEfficiencyBox
        '
        Me.BeforeEfficiencyBox.BackColor = System.Drawing.SystemColors.Window
        Me.HelpProvider1.SetHelpKeyword(Me.BeforeEfficiencyBox, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforeEfficiencyBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforeEfficiencyBox.Location = New System.Drawing.Point(587, 17)
        Me.BeforeEfficiencyBox.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforeEfficiencyBox.Name = "BeforeEfficiencyBox"
        Me.BeforeEfficiencyBox.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforeEfficiencyBox, True)
        Me.BeforeEfficiencyBox.Size = New System.Drawing.Size(100, 88)
        Me.BeforeEfficiencyBox.TabIndex = 11
        Me.BeforeEfficiencyBox.TabStop = False
        Me.BeforeEfficiencyBox.Tag = "MenuItem"
        Me.BeforeEfficiencyBox.Text = "PM efficiency"
        Me.ToolTip1.SetToolTip(Me.BeforeEfficiencyBox, "The power measured by the power meter in a1 of a .w1p file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'PM_Port
        '
        Me.PM_Port.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PM_Port.FormattingEnabled = True
        Me.PM_Port.Items.AddRange(New Object() {"Port 1", "Port 2"})
        Me.PM_Port.Location = New System.Drawing.Point(98, 63)
        Me.PM_Port.Name = "PM_Port"
        Me.PM_Port.Size = New System.Drawing.Size(82, 24)
        Me.PM_Port.TabIndex = 10
        Me.PM_Port.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.PM_Port, "Select the port that the power meter is conntected to during the phase calibration" & _
                "." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This only works for two-port calibrations.")
        '
        'HPR_Port
        '
        Me.HPR_Port.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HPR_Port.FormattingEnabled = True
        Me.HPR_Port.Items.AddRange(New Object() {"Port 1", "Port 2"})
        Me.HPR_Port.Location = New System.Drawing.Point(98, 265)
        Me.HPR_Port.Name = "HPR_Port"
        Me.HPR_Port.Size = New System.Drawing.Size(82, 24)
        Me.HPR_Port.TabIndex = 9
        Me.HPR_Port.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.HPR_Port, "Select the port that the harmonic phase reference is conntected to during the ph" & _
                "ase calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This only works for two-port" & _
                " calibrations.")
        '
        'BeforeHPRMeasurement
        '
        Me.BeforeHPRMeasurement.BackColor = System.Drawing.SystemColors.Window
        Me.BeforeHPRMeasurement.Controls.Add(Me.BeforePanelHPRMeasurement)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforeHPRMeasurement, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforeHPRMeasurement, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforeHPRMeasurement.Location = New System.Drawing.Point(9, 291)
        Me.BeforeHPRMeasurement.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforeHPRMeasurement.Name = "BeforeHPRMeasurement"
        Me.BeforeHPRMeasurement.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforeHPRMeasurement, True)
        Me.BeforeHPRMeasurement.Size = New System.Drawing.Size(100, 98)
        Me.BeforeHPRMeasurement.TabIndex = 8
        Me.BeforeHPRMeasurement.TabStop = False
        Me.BeforeHPRMeasurement.Tag = "MenuItem"
        Me.BeforeHPRMeasurement.Text = "Raw meas."
        Me.ToolTip1.SetToolTip(Me.BeforeHPRMeasurement, "The raw a1 and b1 in a .wnp file measured during the phase calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePanelHPRMeasurement
        '
        Me.BeforePanelHPRMeasurement.AutoScroll = True
        Me.BeforePanelHPRMeasurement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePanelHPRMeasurement, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePanelHPRMeasurement, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePanelHPRMeasurement.Location = New System.Drawing.Point(2, 15)
        Me.BeforePanelHPRMeasurement.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePanelHPRMeasurement.Name = "BeforePanelHPRMeasurement"
        Me.HelpProvider1.SetShowHelp(Me.BeforePanelHPRMeasurement, True)
        Me.BeforePanelHPRMeasurement.Size = New System.Drawing.Size(96, 81)
        Me.BeforePanelHPRMeasurement.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.BeforePanelHPRMeasurement, "The raw a1 and b1 in a .wnp file measured during the phase calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePMMeasurement
        '
        Me.BeforePMMeasurement.BackColor = System.Drawing.SystemColors.Window
        Me.BeforePMMeasurement.Controls.Add(Me.BeforePanelPMMeasurement)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePMMeasurement, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePMMeasurement, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePMMeasurement.Location = New System.Drawing.Point(9, 94)
        Me.BeforePMMeasurement.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePMMeasurement.Name = "BeforePMMeasurement"
        Me.BeforePMMeasurement.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforePMMeasurement, True)
        Me.BeforePMMeasurement.Size = New System.Drawing.Size(100, 98)
        Me.BeforePMMeasurement.TabIndex = 7
        Me.BeforePMMeasurement.TabStop = False
        Me.BeforePMMeasurement.Tag = "MenuItem"
        Me.BeforePMMeasurement.Text = "Raw meas."
        Me.ToolTip1.SetToolTip(Me.BeforePMMeasurement, "The raw a1 and b1 in a .wnp file measured during the power calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePanelPMMeasurement
        '
        Me.BeforePanelPMMeasurement.AutoScroll = True
        Me.BeforePanelPMMeasurement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePanelPMMeasurement, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePanelPMMeasurement, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePanelPMMeasurement.Location = New System.Drawing.Point(2, 15)
        Me.BeforePanelPMMeasurement.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePanelPMMeasurement.Name = "BeforePanelPMMeasurement"
        Me.HelpProvider1.SetShowHelp(Me.BeforePanelPMMeasurement, True)
        Me.BeforePanelPMMeasurement.Size = New System.Drawing.Size(96, 81)
        Me.BeforePanelPMMeasurement.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.BeforePanelPMMeasurement, "The raw a1 and b1 in a .wnp file measured during the power calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforeHPRAmplitude
        '
        Me.BeforeHPRAmplitude.BackColor = System.Drawing.SystemColors.Window
        Me.BeforeHPRAmplitude.Controls.Add(Me.BeforePanelHPR)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforeHPRAmplitude, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforeHPRAmplitude, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforeHPRAmplitude.Location = New System.Drawing.Point(587, 291)
        Me.BeforeHPRAmplitude.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforeHPRAmplitude.Name = "BeforeHPRAmplitude"
        Me.BeforeHPRAmplitude.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforeHPRAmplitude, True)
        Me.BeforeHPRAmplitude.Size = New System.Drawing.Size(100, 98)
        Me.BeforeHPRAmplitude.TabIndex = 6
        Me.BeforeHPRAmplitude.TabStop = False
        Me.BeforeHPRAmplitude.Tag = "MenuItem"
        Me.BeforeHPRAmplitude.Text = "HPR phases"
        Me.ToolTip1.SetToolTip(Me.BeforeHPRAmplitude, "The signal generated by the phase reference in a1 of a .w1p file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePanelHPR
        '
        Me.BeforePanelHPR.AutoScroll = True
        Me.BeforePanelHPR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePanelHPR, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePanelHPR, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePanelHPR.Location = New System.Drawing.Point(2, 15)
        Me.BeforePanelHPR.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePanelHPR.Name = "BeforePanelHPR"
        Me.HelpProvider1.SetShowHelp(Me.BeforePanelHPR, True)
        Me.BeforePanelHPR.Size = New System.Drawing.Size(96, 81)
        Me.BeforePanelHPR.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.BeforePanelHPR, "The signal generated by the phase reference in a1 of a .w1p file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePMAmplitude
        '
        Me.BeforePMAmplitude.BackColor = System.Drawing.SystemColors.Window
        Me.BeforePMAmplitude.Controls.Add(Me.BeforePanelPM)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePMAmplitude, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePMAmplitude, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePMAmplitude.Location = New System.Drawing.Point(587, 107)
        Me.BeforePMAmplitude.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePMAmplitude.Name = "BeforePMAmplitude"
        Me.BeforePMAmplitude.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforePMAmplitude, True)
        Me.BeforePMAmplitude.Size = New System.Drawing.Size(100, 98)
        Me.BeforePMAmplitude.TabIndex = 5
        Me.BeforePMAmplitude.TabStop = False
        Me.BeforePMAmplitude.Tag = "MenuItem"
        Me.BeforePMAmplitude.Text = "PM reading"
        Me.ToolTip1.SetToolTip(Me.BeforePMAmplitude, "The power measured by the power meter in a1 of a .w1p file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePanelPM
        '
        Me.BeforePanelPM.AutoScroll = True
        Me.BeforePanelPM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePanelPM, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePanelPM, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePanelPM.Location = New System.Drawing.Point(2, 15)
        Me.BeforePanelPM.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePanelPM.Name = "BeforePanelPM"
        Me.HelpProvider1.SetShowHelp(Me.BeforePanelPM, True)
        Me.BeforePanelPM.Size = New System.Drawing.Size(96, 81)
        Me.BeforePanelPM.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.BeforePanelPM, "The power measured by the power meter in a1 of a .w1p file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforeHPRMismatch
        '
        Me.BeforeHPRMismatch.BackColor = System.Drawing.SystemColors.Window
        Me.BeforeHPRMismatch.Controls.Add(Me.BeforePanelHPRMismatch)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforeHPRMismatch, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforeHPRMismatch, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforeHPRMismatch.Location = New System.Drawing.Point(438, 291)
        Me.BeforeHPRMismatch.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforeHPRMismatch.Name = "BeforeHPRMismatch"
        Me.BeforeHPRMismatch.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforeHPRMismatch, True)
        Me.BeforeHPRMismatch.Size = New System.Drawing.Size(140, 98)
        Me.BeforeHPRMismatch.TabIndex = 4
        Me.BeforeHPRMismatch.TabStop = False
        Me.BeforeHPRMismatch.Tag = "MenuItem"
        Me.BeforeHPRMismatch.Text = "HPR mismatch"
        Me.ToolTip1.SetToolTip(Me.BeforeHPRMismatch, "The phase-reference reflection coefficient in S11. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePanelHPRMismatch
        '
        Me.BeforePanelHPRMismatch.AutoScroll = True
        Me.BeforePanelHPRMismatch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePanelHPRMismatch, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePanelHPRMismatch, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePanelHPRMismatch.Location = New System.Drawing.Point(2, 15)
        Me.BeforePanelHPRMismatch.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePanelHPRMismatch.Name = "BeforePanelHPRMismatch"
        Me.HelpProvider1.SetShowHelp(Me.BeforePanelHPRMismatch, True)
        Me.BeforePanelHPRMismatch.Size = New System.Drawing.Size(136, 81)
        Me.BeforePanelHPRMismatch.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.BeforePanelHPRMismatch, "The phase-reference mismatch in S11. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePMMismatch
        '
        Me.BeforePMMismatch.BackColor = System.Drawing.SystemColors.Window
        Me.BeforePMMismatch.Controls.Add(Me.BeforePanelPMMismatch)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePMMismatch, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePMMismatch, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePMMismatch.Location = New System.Drawing.Point(438, 94)
        Me.BeforePMMismatch.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePMMismatch.Name = "BeforePMMismatch"
        Me.BeforePMMismatch.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforePMMismatch, True)
        Me.BeforePMMismatch.Size = New System.Drawing.Size(140, 98)
        Me.BeforePMMismatch.TabIndex = 3
        Me.BeforePMMismatch.TabStop = False
        Me.BeforePMMismatch.Tag = "MenuItem"
        Me.BeforePMMismatch.Text = "Power-meter mismatch"
        Me.ToolTip1.SetToolTip(Me.BeforePMMismatch, "The power-meter mismatch in S11." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePanelPMMismatch
        '
        Me.BeforePanelPMMismatch.AutoScroll = True
        Me.BeforePanelPMMismatch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePanelPMMismatch, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePanelPMMismatch, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePanelPMMismatch.Location = New System.Drawing.Point(2, 15)
        Me.BeforePanelPMMismatch.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePanelPMMismatch.Name = "BeforePanelPMMismatch"
        Me.HelpProvider1.SetShowHelp(Me.BeforePanelPMMismatch, True)
        Me.BeforePanelPMMismatch.Size = New System.Drawing.Size(136, 81)
        Me.BeforePanelPMMismatch.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.BeforePanelPMMismatch, "The power-meter reflection coefficient in S11." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for h" & _
                "elp.")
        '
        'BeforeHPRAdaptBox
        '
        Me.BeforeHPRAdaptBox.BackColor = System.Drawing.SystemColors.Window
        Me.BeforeHPRAdaptBox.Controls.Add(Me.BeforePanelHPRAdapter)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforeHPRAdaptBox, "5")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforeHPRAdaptBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforeHPRAdaptBox.Location = New System.Drawing.Point(214, 291)
        Me.BeforeHPRAdaptBox.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforeHPRAdaptBox.Name = "BeforeHPRAdaptBox"
        Me.BeforeHPRAdaptBox.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforeHPRAdaptBox, True)
        Me.BeforeHPRAdaptBox.Size = New System.Drawing.Size(159, 98)
        Me.BeforeHPRAdaptBox.TabIndex = 2
        Me.BeforeHPRAdaptBox.TabStop = False
        Me.BeforeHPRAdaptBox.Tag = "MenuItem"
        Me.BeforeHPRAdaptBox.Text = "Phase-reference adapter"
        Me.ToolTip1.SetToolTip(Me.BeforeHPRAdaptBox, "The adapter used during the phase calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePanelHPRAdapter
        '
        Me.BeforePanelHPRAdapter.AutoScroll = True
        Me.BeforePanelHPRAdapter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePanelHPRAdapter, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePanelHPRAdapter, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePanelHPRAdapter.Location = New System.Drawing.Point(2, 15)
        Me.BeforePanelHPRAdapter.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePanelHPRAdapter.Name = "BeforePanelHPRAdapter"
        Me.HelpProvider1.SetShowHelp(Me.BeforePanelHPRAdapter, True)
        Me.BeforePanelHPRAdapter.Size = New System.Drawing.Size(155, 81)
        Me.BeforePanelHPRAdapter.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.BeforePanelHPRAdapter, "The adapter used during the phase calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePMAdaptBox
        '
        Me.BeforePMAdaptBox.BackColor = System.Drawing.SystemColors.Window
        Me.BeforePMAdaptBox.Controls.Add(Me.BeforePanelPMAdapter)
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePMAdaptBox, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePMAdaptBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePMAdaptBox.Location = New System.Drawing.Point(214, 94)
        Me.BeforePMAdaptBox.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePMAdaptBox.Name = "BeforePMAdaptBox"
        Me.BeforePMAdaptBox.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.BeforePMAdaptBox, True)
        Me.BeforePMAdaptBox.Size = New System.Drawing.Size(159, 98)
        Me.BeforePMAdaptBox.TabIndex = 1
        Me.BeforePMAdaptBox.TabStop = False
        Me.BeforePMAdaptBox.Tag = "MenuItem"
        Me.BeforePMAdaptBox.Text = "Power-meter adapter"
        Me.ToolTip1.SetToolTip(Me.BeforePMAdaptBox, "The adapter used during the power calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePanelPMAdapter
        '
        Me.BeforePanelPMAdapter.AutoScroll = True
        Me.BeforePanelPMAdapter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePanelPMAdapter, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePanelPMAdapter, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePanelPMAdapter.Location = New System.Drawing.Point(2, 15)
        Me.BeforePanelPMAdapter.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePanelPMAdapter.Name = "BeforePanelPMAdapter"
        Me.HelpProvider1.SetShowHelp(Me.BeforePanelPMAdapter, True)
        Me.BeforePanelPMAdapter.Size = New System.Drawing.Size(155, 81)
        Me.BeforePanelPMAdapter.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.BeforePanelPMAdapter, "The adapter used during the power calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'BeforePowerAdapt
        '
        Me.HelpProvider1.SetHelpKeyword(Me.BeforePowerAdapt, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.BeforePowerAdapt, System.Windows.Forms.HelpNavigator.TopicId)
        Me.BeforePowerAdapt.Image = CType(resources.GetObject("BeforePowerAdapt.Image"), System.Drawing.Image)
        Me.BeforePowerAdapt.InitialImage = CType(resources.GetObject("BeforePowerAdapt.InitialImage"), System.Drawing.Image)
        Me.BeforePowerAdapt.Location = New System.Drawing.Point(4, 15)
        Me.BeforePowerAdapt.Margin = New System.Windows.Forms.Padding(2)
        Me.BeforePowerAdapt.Name = "BeforePowerAdapt"
        Me.HelpProvider1.SetShowHelp(Me.BeforePowerAdapt, True)
        Me.BeforePowerAdapt.Size = New System.Drawing.Size(688, 388)
        Me.BeforePowerAdapt.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.BeforePowerAdapt.TabIndex = 0
        Me.BeforePowerAdapt.TabStop = False
        Me.ToolTip1.SetToolTip(Me.BeforePowerAdapt, "Press F1 for help.")
        '
        'PictureBox3
        '
        Me.HelpProvider1.SetHelpKeyword(Me.PictureBox3, "51")
        Me.HelpProvider1.SetHelpNavigator(Me.PictureBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(4, 15)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBox3.Name = "PictureBox3"
        Me.HelpProvider1.SetShowHelp(Me.PictureBox3, True)
        Me.PictureBox3.Size = New System.Drawing.Size(688, 388)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 12
        Me.PictureBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox3, "Press F1 for help.")
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpProvider1.SetHelpKeyword(Me.TabControl1, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.TabControl1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.TabControl1, True)
        Me.TabControl1.Size = New System.Drawing.Size(720, 481)
        Me.TabControl1.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me.TabControl1, "Press F1 for help.")
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox1)
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage5, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage5, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPage5.Name = "TabPage5"
        Me.HelpProvider1.SetShowHelp(Me.TabPage5, True)
        Me.TabPage5.Size = New System.Drawing.Size(712, 455)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Main calibration"
        Me.ToolTip1.SetToolTip(Me.TabPage5, "Main (before) calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(710, 454)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Calibration standards and measurements"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "Press F1 for help.")
        '
        'MenuStrip1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MenuStrip1, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.MenuStrip1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.OptionsToolStripMenuItem1, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.HelpProvider1.SetShowHelp(Me.MenuStrip1, True)
        Me.MenuStrip1.Size = New System.Drawing.Size(721, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        Me.ToolTip1.SetToolTip(Me.MenuStrip1, "Press F1 for help.")
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.toolStripSeparator, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripSeparator8, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        Me.FileToolStripMenuItem.ToolTipText = "Press F1 for help."
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Image = CType(resources.GetObject("NewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NewToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.NewToolStripMenuItem.Text = "&New"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Image = CType(resources.GetObject("OpenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.OpenToolStripMenuItem.Text = "&Open"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(143, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save &As"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(143, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectResultsDirectoryToolStripMenuItem, Me.InitializeCalibrationEngineToolStripMenuItem, Me.ReInitializeCalibrationEngineToolStripMenuItem, Me.CalibrateToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.OptionsToolStripMenuItem.Text = "&Run"
        Me.OptionsToolStripMenuItem.ToolTipText = "Press F1 for help."
        '
        'SelectResultsDirectoryToolStripMenuItem
        '
        Me.SelectResultsDirectoryToolStripMenuItem.CheckOnClick = True
        Me.SelectResultsDirectoryToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResultsDirectory})
        Me.SelectResultsDirectoryToolStripMenuItem.Name = "SelectResultsDirectoryToolStripMenuItem"
        Me.SelectResultsDirectoryToolStripMenuItem.Size = New System.Drawing.Size(295, 22)
        Me.SelectResultsDirectoryToolStripMenuItem.Tag = "MenuItem"
        Me.SelectResultsDirectoryToolStripMenuItem.Text = "Override default results directory"
        Me.SelectResultsDirectoryToolStripMenuItem.ToolTipText = "Directory that holds all fo the calibration results"
        '
        'ResultsDirectory
        '
        Me.ResultsDirectory.Name = "ResultsDirectory"
        Me.ResultsDirectory.ReadOnly = True
        Me.ResultsDirectory.Size = New System.Drawing.Size(600, 23)
        Me.ResultsDirectory.Tag = "MenuItem"
        Me.ResultsDirectory.ToolTipText = "Directory that holds all fo the calibration results"
        '
        'InitializeCalibrationEngineToolStripMenuItem
        '
        Me.InitializeCalibrationEngineToolStripMenuItem.Enabled = False
        Me.InitializeCalibrationEngineToolStripMenuItem.Name = "InitializeCalibrationEngineToolStripMenuItem"
        Me.InitializeCalibrationEngineToolStripMenuItem.Size = New System.Drawing.Size(295, 22)
        Me.InitializeCalibrationEngineToolStripMenuItem.Tag = "MenuItem"
        Me.InitializeCalibrationEngineToolStripMenuItem.Text = "Initialize calibration engine and edit menu"
        '
        'ReInitializeCalibrationEngineToolStripMenuItem
        '
        Me.ReInitializeCalibrationEngineToolStripMenuItem.Enabled = False
        Me.ReInitializeCalibrationEngineToolStripMenuItem.Name = "ReInitializeCalibrationEngineToolStripMenuItem"
        Me.ReInitializeCalibrationEngineToolStripMenuItem.Size = New System.Drawing.Size(295, 22)
        Me.ReInitializeCalibrationEngineToolStripMenuItem.Tag = "MenuItem"
        Me.ReInitializeCalibrationEngineToolStripMenuItem.Text = "Re-edit calibration-engine menu"
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.Enabled = False
        Me.CalibrateToolStripMenuItem.Name = "CalibrateToolStripMenuItem"
        Me.CalibrateToolStripMenuItem.Size = New System.Drawing.Size(295, 22)
        Me.CalibrateToolStripMenuItem.Tag = "MenuItem"
        Me.CalibrateToolStripMenuItem.Text = "Calibrate"
        '
        'OptionsToolStripMenuItem1
        '
        Me.OptionsToolStripMenuItem1.CheckOnClick = True
        Me.OptionsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetExperimentNameToolStripMenuItem, Me.DUTSuffixToolStripMenuItem, Me.CovarianceAnalysisToolStripMenuItem, Me.MonteCarloAnalysisToolStripMenuItem, Me.NumberOfMonteCarloSimulationsToolStripMenuItem1, Me.RunCalculationsInParallel, Me.ToolStripSeparator7, Me.SetEpsEffEstimateToolStripMenuItem1, Me.MultiCalEpsilonEffectiveOptionsToolStripMenuItem, Me.ReferenceplaneTranslationToolStripMenuItem, Me.SecondtierCalibration, Me.TRLRefImpedance50OhmsSet, Me.TurnOnSmoothingChecked, Me.ToolStripSeparator1, Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem, Me.FormAverageOfDUTMeasurementsToolStripMenuItem, Me.WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem, Me.UsePMCalFactorInsteadOfEff, Me.UseOscilloscopeToCalibratePhaseToolStripMenuItem, Me.ToolStripSeparator9, Me.SetPhaseOfFundamental, Me.CalculatesnpFilesFromwnp, Me.Extract1Port, Me.AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem, Me.UseConventionalCrosstalkModel, Me.InterpolationMethodToolStripMenuItem, Me.SaveDUTmeasFilesInResultsDirectory, Me.SavemeasFilesInSubdirectories, Me.SaveIQErrorsWithDUTs, Me.Binary, Me.ToolStripSeparator2, Me.VerboseReportingToolStripMenuItem, Me.ViewErrorListToolStripMenuItem})
        Me.OptionsToolStripMenuItem1.Name = "OptionsToolStripMenuItem1"
        Me.OptionsToolStripMenuItem1.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem1.Tag = "MenuItem"
        Me.OptionsToolStripMenuItem1.Text = "Options"
        Me.OptionsToolStripMenuItem1.ToolTipText = "Press F1 for help."
        '
        'SetExperimentNameToolStripMenuItem
        '
        Me.SetExperimentNameToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetExperimentName})
        Me.SetExperimentNameToolStripMenuItem.Name = "SetExperimentNameToolStripMenuItem"
        Me.SetExperimentNameToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.SetExperimentNameToolStripMenuItem.Text = "Experiment name"
        Me.SetExperimentNameToolStripMenuItem.ToolTipText = "Overide default experiment name with an optional experiment name." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The experiment name is used to keep random" & _
            " parameters uncorrelated."
        '
        'SetExperimentName
        '
        Me.SetExperimentName.Name = "SetExperimentName"
        Me.SetExperimentName.Size = New System.Drawing.Size(100, 23)
        Me.SetExperimentName.Tag = "MenuItemNew"
        Me.SetExperimentName.ToolTipText = "Overide default experiment name with an optional experiment name." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The experiment na" & _
            "me is used to keep random parameters uncorrelated from calibration to calibration" & _
            "."
        '
        'DUTSuffixToolStripMenuItem
        '
        Me.DUTSuffixToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DUTSuffix})
        Me.DUTSuffixToolStripMenuItem.Name = "DUTSuffixToolStripMenuItem"
        Me.DUTSuffixToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.DUTSuffixToolStripMenuItem.Text = "DUT suffix"
        Me.DUTSuffixToolStripMenuItem.ToolTipText = resources.GetString("DUTSuffixToolStripMenuItem.ToolTipText")
        '
        'DUTSuffix
        '
        Me.DUTSuffix.Name = "DUTSuffix"
        Me.DUTSuffix.Size = New System.Drawing.Size(100, 23)
        Me.DUTSuffix.Tag = "MenuItem"
        Me.DUTSuffix.ToolTipText = resources.GetString("DUTSuffix.ToolTipText")
        '
        'CovarianceAnalysisToolStripMenuItem
        '
        Me.CovarianceAnalysisToolStripMenuItem.Checked = True
        Me.CovarianceAnalysisToolStripMenuItem.CheckOnClick = True
        Me.CovarianceAnalysisToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CovarianceAnalysisToolStripMenuItem.Name = "CovarianceAnalysisToolStripMenuItem"
        Me.CovarianceAnalysisToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.CovarianceAnalysisToolStripMenuItem.Tag = "MenuItem"
        Me.CovarianceAnalysisToolStripMenuItem.Text = "Perform sensitivity analysis"
        Me.CovarianceAnalysisToolStripMenuItem.ToolTipText = "Check to perform sensitivity analysis"
        '
        'MonteCarloAnalysisToolStripMenuItem
        '
        Me.MonteCarloAnalysisToolStripMenuItem.Checked = True
        Me.MonteCarloAnalysisToolStripMenuItem.CheckOnClick = True
        Me.MonteCarloAnalysisToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MonteCarloAnalysisToolStripMenuItem.Name = "MonteCarloAnalysisToolStripMenuItem"
        Me.MonteCarloAnalysisToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.MonteCarloAnalysisToolStripMenuItem.Tag = "MenuItem"
        Me.MonteCarloAnalysisToolStripMenuItem.Text = "Perform Monte-Carlo analysis"
        Me.MonteCarloAnalysisToolStripMenuItem.ToolTipText = "Check to perform Monte-Carlo analysis"
        '
        'NumberOfMonteCarloSimulationsToolStripMenuItem1
        '
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberMonteCarloSimulations})
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem1.Name = "NumberOfMonteCarloSimulationsToolStripMenuItem1"
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem1.Size = New System.Drawing.Size(417, 22)
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem1.Text = "Number of Monte-Carlo simulations"
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem1.ToolTipText = "Choose the number of Monte-Carlo simulations"
        '
        'NumberMonteCarloSimulations
        '
        Me.NumberMonteCarloSimulations.Name = "NumberMonteCarloSimulations"
        Me.NumberMonteCarloSimulations.Size = New System.Drawing.Size(100, 23)
        Me.NumberMonteCarloSimulations.Tag = "MenuItem"
        Me.NumberMonteCarloSimulations.Text = "100"
        Me.NumberMonteCarloSimulations.ToolTipText = "Choose the number of Monte-Carlo simulations"
        '
        'RunCalculationsInParallel
        '
        Me.RunCalculationsInParallel.Checked = True
        Me.RunCalculationsInParallel.CheckOnClick = True
        Me.RunCalculationsInParallel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RunCalculationsInParallel.Name = "RunCalculationsInParallel"
        Me.RunCalculationsInParallel.Size = New System.Drawing.Size(417, 22)
        Me.RunCalculationsInParallel.Tag = "MenuItem"
        Me.RunCalculationsInParallel.Text = "Run calculations in parallel"
        Me.RunCalculationsInParallel.ToolTipText = "Check to run calculations in parallel on multiprocessor machines."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(414, 6)
        '
        'SetEpsEffEstimateToolStripMenuItem1
        '
        Me.SetEpsEffEstimateToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RealPartToolStripMenuItem1, Me.ImagPartToolStripMenuItem1})
        Me.SetEpsEffEstimateToolStripMenuItem1.Name = "SetEpsEffEstimateToolStripMenuItem1"
        Me.SetEpsEffEstimateToolStripMenuItem1.Size = New System.Drawing.Size(417, 22)
        Me.SetEpsEffEstimateToolStripMenuItem1.Text = "Set EpsEff Estimate"
        '
        'RealPartToolStripMenuItem1
        '
        Me.RealPartToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EpsEffR})
        Me.RealPartToolStripMenuItem1.Name = "RealPartToolStripMenuItem1"
        Me.RealPartToolStripMenuItem1.Size = New System.Drawing.Size(158, 22)
        Me.RealPartToolStripMenuItem1.Text = "Real part"
        Me.RealPartToolStripMenuItem1.ToolTipText = "Set real part < 0 for waveguide cuttoff frequency in GHz."
        '
        'EpsEffR
        '
        Me.EpsEffR.Name = "EpsEffR"
        Me.EpsEffR.Size = New System.Drawing.Size(100, 23)
        Me.EpsEffR.Tag = "MenuItem"
        Me.EpsEffR.Text = "1"
        Me.EpsEffR.ToolTipText = "Set real part < 0 for waveguide cuttoff frequency in GHz."
        '
        'ImagPartToolStripMenuItem1
        '
        Me.ImagPartToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EpsEffI})
        Me.ImagPartToolStripMenuItem1.Name = "ImagPartToolStripMenuItem1"
        Me.ImagPartToolStripMenuItem1.Size = New System.Drawing.Size(158, 22)
        Me.ImagPartToolStripMenuItem1.Text = "Imag part (<=0)"
        Me.ImagPartToolStripMenuItem1.ToolTipText = "The imaginary part of the effective dielectric constant at 1 GHz."
        '
        'EpsEffI
        '
        Me.EpsEffI.Name = "EpsEffI"
        Me.EpsEffI.Size = New System.Drawing.Size(100, 23)
        Me.EpsEffI.Tag = "MenuItem"
        Me.EpsEffI.Text = "0"
        Me.EpsEffI.ToolTipText = "The imaginary part of the effective dielectric constant at 1 GHz."
        '
        'MultiCalEpsilonEffectiveOptionsToolStripMenuItem
        '
        Me.MultiCalEpsilonEffectiveOptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem, Me.NumberOfAveragesToolStripMenuItem, Me.SignToleranceToolStripMenuItem})
        Me.MultiCalEpsilonEffectiveOptionsToolStripMenuItem.Name = "MultiCalEpsilonEffectiveOptionsToolStripMenuItem"
        Me.MultiCalEpsilonEffectiveOptionsToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.MultiCalEpsilonEffectiveOptionsToolStripMenuItem.Text = "MultiCal epsilon effective options"
        '
        'FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem
        '
        Me.FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EPS_TRACK_FREQ})
        Me.FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem.Name = "FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem"
        Me.FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem.Size = New System.Drawing.Size(317, 22)
        Me.FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem.Text = "Frequency to start using prior values of eps eff"
        Me.FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem.ToolTipText = "tells MultiCal when to start using the running average as the guess"
        '
        'EPS_TRACK_FREQ
        '
        Me.EPS_TRACK_FREQ.Name = "EPS_TRACK_FREQ"
        Me.EPS_TRACK_FREQ.Size = New System.Drawing.Size(100, 23)
        Me.EPS_TRACK_FREQ.Tag = "MenuItem"
        Me.EPS_TRACK_FREQ.Text = "10.0"
        Me.EPS_TRACK_FREQ.ToolTipText = "tells MultiCal when to start using the running average as the guess."
        '
        'NumberOfAveragesToolStripMenuItem
        '
        Me.NumberOfAveragesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EPS_NUMBER_FREQ})
        Me.NumberOfAveragesToolStripMenuItem.Name = "NumberOfAveragesToolStripMenuItem"
        Me.NumberOfAveragesToolStripMenuItem.Size = New System.Drawing.Size(317, 22)
        Me.NumberOfAveragesToolStripMenuItem.Text = "Number of averages"
        Me.NumberOfAveragesToolStripMenuItem.ToolTipText = "the number of running averages MultiCal uses for Eps"
        '
        'EPS_NUMBER_FREQ
        '
        Me.EPS_NUMBER_FREQ.Name = "EPS_NUMBER_FREQ"
        Me.EPS_NUMBER_FREQ.Size = New System.Drawing.Size(100, 23)
        Me.EPS_NUMBER_FREQ.Tag = "MenuItem"
        Me.EPS_NUMBER_FREQ.Text = "5"
        Me.EPS_NUMBER_FREQ.ToolTipText = "the number of running averages MultiCal uses for Eps"
        '
        'SignToleranceToolStripMenuItem
        '
        Me.SignToleranceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SIGN_TOL})
        Me.SignToleranceToolStripMenuItem.Name = "SignToleranceToolStripMenuItem"
        Me.SignToleranceToolStripMenuItem.Size = New System.Drawing.Size(317, 22)
        Me.SignToleranceToolStripMenuItem.Text = "Sign tolerance"
        '
        'SIGN_TOL
        '
        Me.SIGN_TOL.Name = "SIGN_TOL"
        Me.SIGN_TOL.Size = New System.Drawing.Size(100, 23)
        Me.SIGN_TOL.Tag = "MenuItem"
        Me.SIGN_TOL.Text = "0.001"
        Me.SIGN_TOL.ToolTipText = "The MultiCal sign tolerance on the imaginary part of epsilon effective."
        '
        'ReferenceplaneTranslationToolStripMenuItem
        '
        Me.ReferenceplaneTranslationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReferencePlaneTrans})
        Me.ReferenceplaneTranslationToolStripMenuItem.Name = "ReferenceplaneTranslationToolStripMenuItem"
        Me.ReferenceplaneTranslationToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.ReferenceplaneTranslationToolStripMenuItem.Tag = ""
        Me.ReferenceplaneTranslationToolStripMenuItem.Text = "Reference-plane translation (cm)"
        Me.ReferenceplaneTranslationToolStripMenuItem.ToolTipText = resources.GetString("ReferenceplaneTranslationToolStripMenuItem.ToolTipText")
        '
        'ReferencePlaneTrans
        '
        Me.ReferencePlaneTrans.Name = "ReferencePlaneTrans"
        Me.ReferencePlaneTrans.Size = New System.Drawing.Size(100, 23)
        Me.ReferencePlaneTrans.Tag = "MenuItem"
        Me.ReferencePlaneTrans.ToolTipText = resources.GetString("ReferencePlaneTrans.ToolTipText")
        '
        'SecondtierCalibration
        '
        Me.SecondtierCalibration.CheckOnClick = True
        Me.SecondtierCalibration.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FixtureLength1, Me.FixtureLength2})
        Me.SecondtierCalibration.Name = "SecondtierCalibration"
        Me.SecondtierCalibration.Size = New System.Drawing.Size(417, 22)
        Me.SecondtierCalibration.Tag = "MenuItem"
        Me.SecondtierCalibration.Text = "Second-tier calibration with fixture lengths (cm)"
        Me.SecondtierCalibration.ToolTipText = "Check for second-tier MultiCal calibrations and enter fixture lengths in cm at th" & _
            "e right." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "StatistiCAL fixture " & _
            "lenghts are implement in the StatisitCAL menus."
        '
        'FixtureLength1
        '
        Me.FixtureLength1.Name = "FixtureLength1"
        Me.FixtureLength1.Size = New System.Drawing.Size(150, 23)
        Me.FixtureLength1.Tag = "MenuItem"
        Me.FixtureLength1.Text = "Port 1 fixture length"
        Me.FixtureLength1.ToolTipText = "Fixture lengths for second-tier MultiCal in cm." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "StatistiCAL fixture lenghts" & _
            " are implement in the StatisitCAL menus."
        '
        'FixtureLength2
        '
        Me.FixtureLength2.Name = "FixtureLength2"
        Me.FixtureLength2.Size = New System.Drawing.Size(150, 23)
        Me.FixtureLength2.Tag = "MenuItem"
        Me.FixtureLength2.Text = "Port 2 fixture length"
        Me.FixtureLength2.ToolTipText = "Fixture lengths for second-tier MultiCal in cm." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "StatistiCAL fixture lenghts" & _
            " are implement in the StatisitCAL menus."
        '
        'TRLRefImpedance50OhmsSet
        '
        Me.TRLRefImpedance50OhmsSet.Checked = True
        Me.TRLRefImpedance50OhmsSet.CheckOnClick = True
        Me.TRLRefImpedance50OhmsSet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TRLRefImpedance50OhmsSet.Name = "TRLRefImpedance50OhmsSet"
        Me.TRLRefImpedance50OhmsSet.Size = New System.Drawing.Size(417, 22)
        Me.TRLRefImpedance50OhmsSet.Tag = "MenuItem"
        Me.TRLRefImpedance50OhmsSet.Text = "Set TRL reference impedance to 50 Ohms"
        Me.TRLRefImpedance50OhmsSet.ToolTipText = "Check this and set the capacitance on the front panel to transform TRL reference " & _
            "impedance to 50 Ohms"
        '
        'TurnOnSmoothingChecked
        '
        Me.TurnOnSmoothingChecked.CheckOnClick = True
        Me.TurnOnSmoothingChecked.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TurnOnSmoothingValue})
        Me.TurnOnSmoothingChecked.Name = "TurnOnSmoothingChecked"
        Me.TurnOnSmoothingChecked.Size = New System.Drawing.Size(417, 22)
        Me.TurnOnSmoothingChecked.Tag = "MenuItem"
        Me.TurnOnSmoothingChecked.Text = "Turn on smoothing"
        Me.TurnOnSmoothingChecked.ToolTipText = "Turn on smoothing of the errors by looking for jumps in perturbed values."
        '
        'TurnOnSmoothingValue
        '
        Me.TurnOnSmoothingValue.Name = "TurnOnSmoothingValue"
        Me.TurnOnSmoothingValue.Size = New System.Drawing.Size(100, 23)
        Me.TurnOnSmoothingValue.Tag = "MenuItem"
        Me.TurnOnSmoothingValue.Text = "0.1"
        Me.TurnOnSmoothingValue.ToolTipText = "Set the threshold for smoothing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Large numbers smooth less, small " & _
            "numbers try to smooth even small bumps."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(414, 6)
        '
        'PerformBothBeforeAndAfterCalibrationsToolStripMenuItem
        '
        Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.CheckOnClick = True
        Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem})
        Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.Name = "PerformBothBeforeAndAfterCalibrationsToolStripMenuItem"
        Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.Tag = "MenuItem"
        Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.Text = "Perform before and after calibrations"
        Me.PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.ToolTipText = resources.GetString("PerformBothBeforeAndAfterCalibrationsToolStripMenuItem.ToolTipText")
        '
        'IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem
        '
        Me.IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem.CheckOnClick = True
        Me.IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem.Name = "IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem"
        Me.IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem.Size = New System.Drawing.Size(304, 22)
        Me.IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem.Tag = "MenuItem"
        Me.IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem.Text = "Include both before and after in uncertainty"
        Me.IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem.ToolTipText = resources.GetString("IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem.ToolTipText")
        '
        'FormAverageOfDUTMeasurementsToolStripMenuItem
        '
        Me.FormAverageOfDUTMeasurementsToolStripMenuItem.CheckOnClick = True
        Me.FormAverageOfDUTMeasurementsToolStripMenuItem.Name = "FormAverageOfDUTMeasurementsToolStripMenuItem"
        Me.FormAverageOfDUTMeasurementsToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.FormAverageOfDUTMeasurementsToolStripMenuItem.Tag = "MenuItem"
        Me.FormAverageOfDUTMeasurementsToolStripMenuItem.Text = "Form mean of DUT measurements"
        Me.FormAverageOfDUTMeasurementsToolStripMenuItem.ToolTipText = resources.GetString("FormAverageOfDUTMeasurementsToolStripMenuItem.ToolTipText")
        Me.FormAverageOfDUTMeasurementsToolStripMenuItem.Visible = False
        '
        'UseOscilloscopeToCalibratePhaseToolStripMenuItem
        '
        Me.UseOscilloscopeToCalibratePhaseToolStripMenuItem.CheckOnClick = True
        Me.UseOscilloscopeToCalibratePhaseToolStripMenuItem.Name = "UseOscilloscopeToCalibratePhaseToolStripMenuItem"
        Me.UseOscilloscopeToCalibratePhaseToolStripMenuItem.Size = New System.Drawing.Size(367, 22)
        Me.UseOscilloscopeToCalibratePhaseToolStripMenuItem.Tag = "MenuItem"
        Me.UseOscilloscopeToCalibratePhaseToolStripMenuItem.Text = "Use oscilloscope to calibrate phase"
        Me.UseOscilloscopeToCalibratePhaseToolStripMenuItem.ToolTipText = resources.GetString("UseOscilloscopeToCalibratePhaseToolStripMenuItem.ToolTipText")
        '
        'WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem
        '
        Me.WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WaveNormalization})
        Me.WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem.Name = "WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem"
        Me.WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem.Text = "Wave-parameter amplitude normalization when using .power file"
        '
        'WaveNormalization
        '
        Me.WaveNormalization.DropDownWidth = 600
        Me.WaveNormalization.Items.AddRange(New Object() {"Agilent Voltage-Wave Normalization {|a|=sqrt(PmW/10)} (default MUF normalization)", "Milliwatt Power Normalization {|a|=sqrt(PmW)}", "Watt Power Normalization {|a|=sqrt(PmW/1000)}"})
        Me.WaveNormalization.Name = "WaveNormalization"
        Me.WaveNormalization.Size = New System.Drawing.Size(300, 23)
        Me.WaveNormalization.Tag = "MenuItem"
        '
        'UsePMCalFactorInsteadOfEff
        '
        Me.UsePMCalFactorInsteadOfEff.CheckOnClick = True
        Me.UsePMCalFactorInsteadOfEff.Name = "UsePMCalFactorInsteadOfEff"
        Me.UsePMCalFactorInsteadOfEff.Size = New System.Drawing.Size(417, 22)
        Me.UsePMCalFactorInsteadOfEff.Tag = "MenuItem"
        Me.UsePMCalFactorInsteadOfEff.Text = "Use power-meter calibration factor instead of efficiency"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(364, 6)
        '
        'SetPhaseOfFundamental
        '
        Me.SetPhaseOfFundamental.CheckOnClick = True
        Me.SetPhaseOfFundamental.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormFreq})
        Me.SetPhaseOfFundamental.Name = "SetPhaseOfFundamental"
        Me.SetPhaseOfFundamental.Size = New System.Drawing.Size(417, 22)
        Me.SetPhaseOfFundamental.Tag = "MenuItem"
        Me.SetPhaseOfFundamental.Text = "Set phase of .wnp fundamentals to zero"
        Me.SetPhaseOfFundamental.ToolTipText = "Check this box to set the phase of the fundamental tone to zero." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Fundamental tone is the first fr" & _
            "equency point by default." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Set the normalization frequency to " & _
            "the right to override that default." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'NormFreq
        '
        Me.NormFreq.Name = "NormFreq"
        Me.NormFreq.Size = New System.Drawing.Size(200, 23)
        Me.NormFreq.Tag = "MenuItem"
        Me.NormFreq.Text = "Fundemantal frequency in (GHz)"
        Me.NormFreq.ToolTipText = "The frequency in GHz of the fundamental tone whose phase is set  to zero." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Fundamental tone is t" & _
            "he first frequency point by default." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Set the normalization fr" & _
            "equency here to override that default."
        '
        'CalculatesnpFilesFromwnp
        '
        Me.CalculatesnpFilesFromwnp.Checked = True
        Me.CalculatesnpFilesFromwnp.CheckOnClick = True
        Me.CalculatesnpFilesFromwnp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CalculatesnpFilesFromwnp.Name = "CalculatesnpFilesFromwnp"
        Me.CalculatesnpFilesFromwnp.Size = New System.Drawing.Size(417, 22)
        Me.CalculatesnpFilesFromwnp.Tag = "MenuItem"
        Me.CalculatesnpFilesFromwnp.Text = "Calculate .snp files from .wnp files"
        Me.CalculatesnpFilesFromwnp.ToolTipText = resources.GetString("CalculatesnpFilesFromwnp.ToolTipText")
        '
        'Extract1Port
        '
        Me.Extract1Port.CheckOnClick = True
        Me.Extract1Port.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Extract1PortValue})
        Me.Extract1Port.Name = "Extract1Port"
        Me.Extract1Port.Size = New System.Drawing.Size(417, 22)
        Me.Extract1Port.Tag = "MenuItem"
        Me.Extract1Port.Text = "Extract .s1p file from .snp result"
        Me.Extract1Port.ToolTipText = "Check this box to enable extracting a .s1p file from the .snp result." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Put the p" & _
            "ort number in the box to the right."
        '
        'Extract1PortValue
        '
        Me.Extract1PortValue.Name = "Extract1PortValue"
        Me.Extract1PortValue.Size = New System.Drawing.Size(100, 23)
        Me.Extract1PortValue.Tag = "MenuItem"
        Me.Extract1PortValue.Text = "1"
        Me.Extract1PortValue.ToolTipText = "Enter the port of the .snp file from which you will extract the .s1p file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then check" & _
            " the box to enable."
        '
        'AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem
        '
        Me.AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem.CheckOnClick = True
        Me.AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem.Name = "AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem"
        Me.AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem.Tag = "MenuItem"
        Me.AddDCTermsToWaveFilesIfDcviFileIsPresentToolStripMenuItem.Text = "Add DC terms to results if .DCxxx files present"
        '
        'UseConventionalCrosstalkModel
        '
        Me.UseConventionalCrosstalkModel.CheckOnClick = True
        Me.UseConventionalCrosstalkModel.Name = "UseConventionalCrosstalkModel"
        Me.UseConventionalCrosstalkModel.Size = New System.Drawing.Size(417, 22)
        Me.UseConventionalCrosstalkModel.Tag = "MenuItem"
        Me.UseConventionalCrosstalkModel.Text = "Use conventional crosstalk model"
        Me.UseConventionalCrosstalkModel.ToolTipText = "The default is to use the two-tier crosstalk model for calibrating and uncalibrati" & _
            "ng."
        '
        'InterpolationMethodToolStripMenuItem
        '
        Me.InterpolationMethodToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MagnitudePhaseInterpolationMethod})
        Me.InterpolationMethodToolStripMenuItem.Name = "InterpolationMethodToolStripMenuItem"
        Me.InterpolationMethodToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.InterpolationMethodToolStripMenuItem.Text = "Interpolation method"
        Me.InterpolationMethodToolStripMenuItem.ToolTipText = "Choose the prefered interpolation method." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Interpolation is performed to th" & _
            "e DUT data grid."
        '
        'MagnitudePhaseInterpolationMethod
        '
        Me.MagnitudePhaseInterpolationMethod.Items.AddRange(New Object() {"Real-imaginary interpolation (default)", "Magnitude-phase interpolation for scattering and wave parameters", "Magnitude-phase interpolation for all complex quantities"})
        Me.MagnitudePhaseInterpolationMethod.Name = "MagnitudePhaseInterpolationMethod"
        Me.MagnitudePhaseInterpolationMethod.Size = New System.Drawing.Size(400, 23)
        Me.MagnitudePhaseInterpolationMethod.Tag = "MenuItem"
        Me.MagnitudePhaseInterpolationMethod.ToolTipText = "Choose the prefered interpolation method." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Interpolation is performed to th" & _
            "e DUT data grid."
        '
        'SaveDUTmeasFilesInResultsDirectory
        '
        Me.SaveDUTmeasFilesInResultsDirectory.CheckOnClick = True
        Me.SaveDUTmeasFilesInResultsDirectory.Name = "SaveDUTmeasFilesInResultsDirectory"
        Me.SaveDUTmeasFilesInResultsDirectory.Size = New System.Drawing.Size(417, 22)
        Me.SaveDUTmeasFilesInResultsDirectory.Tag = "MenuItem"
        Me.SaveDUTmeasFilesInResultsDirectory.Text = "Save DUT .meas files in results directory"
        Me.SaveDUTmeasFilesInResultsDirectory.ToolTipText = resources.GetString("SaveDUTmeasFilesInResultsDirectory.ToolTipText")
        '
        'SavemeasFilesInSubdirectories
        '
        Me.SavemeasFilesInSubdirectories.Checked = True
        Me.SavemeasFilesInSubdirectories.CheckOnClick = True
        Me.SavemeasFilesInSubdirectories.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SavemeasFilesInSubdirectories.Name = "SavemeasFilesInSubdirectories"
        Me.SavemeasFilesInSubdirectories.Size = New System.Drawing.Size(417, 22)
        Me.SavemeasFilesInSubdirectories.Tag = "MenuItem"
        Me.SavemeasFilesInSubdirectories.Text = "Save DUT .meas files in subdirectories"
        Me.SavemeasFilesInSubdirectories.ToolTipText = resources.GetString("SavemeasFilesInSubdirectories.ToolTipText")
        Me.SavemeasFilesInSubdirectories.Visible = False
        '
        'SaveIQErrorsWithDUTs
        '
        Me.SaveIQErrorsWithDUTs.CheckOnClick = True
        Me.SaveIQErrorsWithDUTs.Name = "SaveIQErrorsWithDUTs"
        Me.SaveIQErrorsWithDUTs.Size = New System.Drawing.Size(417, 22)
        Me.SaveIQErrorsWithDUTs.Tag = "MenuItem"
        Me.SaveIQErrorsWithDUTs.Text = "Save IQ errors with DUTs"
        Me.SaveIQErrorsWithDUTs.ToolTipText = "Save IQ errors for DUTs." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only use this if you intend to use the file" & _
            "s to create E-Cal definition files for VeridiCAL."
        '
        'Binary
        '
        Me.Binary.CheckOnClick = True
        Me.Binary.Name = "Binary"
        Me.Binary.Size = New System.Drawing.Size(417, 22)
        Me.Binary.Tag = "MenuItem"
        Me.Binary.Text = "Save output files in binary format"
        Me.Binary.ToolTipText = "Files are saved in a binary format when checked." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The keyword ""_binary"" is appended to th" & _
            "e file extension." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Binary format files are faster to read, but a" & _
            "re not saved in archive files." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(414, 6)
        '
        'VerboseReportingToolStripMenuItem
        '
        Me.VerboseReportingToolStripMenuItem.CheckOnClick = True
        Me.VerboseReportingToolStripMenuItem.Name = "VerboseReportingToolStripMenuItem"
        Me.VerboseReportingToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.VerboseReportingToolStripMenuItem.Tag = "MenuItem"
        Me.VerboseReportingToolStripMenuItem.Text = "Verbose reporting"
        Me.VerboseReportingToolStripMenuItem.ToolTipText = "Enable verbose plots and other reporting both on screen and disk."
        '
        'ViewErrorListToolStripMenuItem
        '
        Me.ViewErrorListToolStripMenuItem.Name = "ViewErrorListToolStripMenuItem"
        Me.ViewErrorListToolStripMenuItem.Size = New System.Drawing.Size(417, 22)
        Me.ViewErrorListToolStripMenuItem.Text = "View error list"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.ADSExampleFilesToolStripMenuItem, Me.toolStripSeparator5, Me.LoadOneportSOLExampleToolStripMenuItem, Me.LoadTwoportSOLTExampleToolStripMenuItem, Me.LoadTwoportTSMExampleToolStripMenuItem, Me.LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem, Me.ToolStripSeparator6, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        Me.HelpToolStripMenuItem.ToolTipText = "Press F1 for help."
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(348, 22)
        Me.ContentsToolStripMenuItem.Text = "Help"
        '
        'ADSExampleFilesToolStripMenuItem
        '
        Me.ADSExampleFilesToolStripMenuItem.Name = "ADSExampleFilesToolStripMenuItem"
        Me.ADSExampleFilesToolStripMenuItem.Size = New System.Drawing.Size(348, 22)
        Me.ADSExampleFilesToolStripMenuItem.Text = "ADS Example Files"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(345, 6)
        '
        'LoadOneportSOLExampleToolStripMenuItem
        '
        Me.LoadOneportSOLExampleToolStripMenuItem.Name = "LoadOneportSOLExampleToolStripMenuItem"
        Me.LoadOneportSOLExampleToolStripMenuItem.Size = New System.Drawing.Size(348, 22)
        Me.LoadOneportSOLExampleToolStripMenuItem.Text = "Load one-port SOL example"
        Me.LoadOneportSOLExampleToolStripMenuItem.ToolTipText = "Load an example." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To run the example, set th" & _
            "e results directory using Run>Click here to set results directory." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then click" & _
            " on Run>Calculate."
        '
        'LoadTwoportSOLTExampleToolStripMenuItem
        '
        Me.LoadTwoportSOLTExampleToolStripMenuItem.Name = "LoadTwoportSOLTExampleToolStripMenuItem"
        Me.LoadTwoportSOLTExampleToolStripMenuItem.Size = New System.Drawing.Size(348, 22)
        Me.LoadTwoportSOLTExampleToolStripMenuItem.Text = "Load two-port SOLT example"
        Me.LoadTwoportSOLTExampleToolStripMenuItem.ToolTipText = "Load an example." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To run the example, set the resu" & _
            "lts directory using Run>Click here to set results directory." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then click o" & _
            "n Run>Calculate."
        '
        'LoadTwoportTSMExampleToolStripMenuItem
        '
        Me.LoadTwoportTSMExampleToolStripMenuItem.Name = "LoadTwoportTSMExampleToolStripMenuItem"
        Me.LoadTwoportTSMExampleToolStripMenuItem.Size = New System.Drawing.Size(348, 22)
        Me.LoadTwoportTSMExampleToolStripMenuItem.Text = "Load two-port TSM example"
        Me.LoadTwoportTSMExampleToolStripMenuItem.ToolTipText = "Load an example." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To run the example, set the resu" & _
            "lts directory using Run>Click here to set results directory." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then click o" & _
            "n Run>Calculate."
        '
        'LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem
        '
        Me.LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem.Name = "LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem"
        Me.LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem.Size = New System.Drawing.Size(348, 22)
        Me.LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem.Text = "Load two-port example using the StatistiCAL engine"
        Me.LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem.ToolTipText = "Load an example." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To run the example, set the resu" & _
            "lts directory using Run>Click here to set results directory." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Then click o" & _
            "n Run>Calculate."
        Me.LoadTwoportExampleUsingTheStatistiCALEngineToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(345, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(348, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'SplitContainer2
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SplitContainer2, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.SplitContainer2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TabControl1)
        Me.HelpProvider1.SetHelpKeyword(Me.SplitContainer2.Panel1, "10")
        Me.HelpProvider1.SetHelpNavigator(Me.SplitContainer2.Panel1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2.Panel1, True)
        Me.ToolTip1.SetToolTip(Me.SplitContainer2.Panel1, "Press F1 for help.")
        Me.SplitContainer2.Panel2Collapsed = True
        Me.SplitContainer2.Panel2MinSize = 0
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2, True)
        Me.SplitContainer2.Size = New System.Drawing.Size(720, 481)
        Me.SplitContainer2.SplitterDistance = 695
        Me.SplitContainer2.SplitterWidth = 3
        Me.SplitContainer2.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.SplitContainer2, "Press F1 for help.")
        '
        'Process1
        '
        Me.Process1.StartInfo.Domain = ""
        Me.Process1.StartInfo.LoadUserProfile = False
        Me.Process1.StartInfo.Password = Nothing
        Me.Process1.StartInfo.StandardErrorEncoding = Nothing
        Me.Process1.StartInfo.StandardOutputEncoding = Nothing
        Me.Process1.StartInfo.UserName = ""
        Me.Process1.SynchronizingObject = Me
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem7, Me.ToolStripSeparator4, Me.CopyToolStripMenuItem, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(113, 98)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripMenuItem7.Text = "&Browse"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(109, 6)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripMenuItem8.Text = "Paste"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripMenuItem9.Text = "Delete"
        '
        'ErrorReportTextBox
        '
        Me.ErrorReportTextBox.Location = New System.Drawing.Point(719, 509)
        Me.ErrorReportTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ErrorReportTextBox.Multiline = True
        Me.ErrorReportTextBox.Name = "ErrorReportTextBox"
        Me.ErrorReportTextBox.Size = New System.Drawing.Size(59, 14)
        Me.ErrorReportTextBox.TabIndex = 26
        Me.ErrorReportTextBox.Tag = "MenuItemNew"
        Me.ErrorReportTextBox.Visible = False
        '
        'CalibrationMenuTextBox
        '
        Me.CalibrationMenuTextBox.Location = New System.Drawing.Point(794, 509)
        Me.CalibrationMenuTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.CalibrationMenuTextBox.Multiline = True
        Me.CalibrationMenuTextBox.Name = "CalibrationMenuTextBox"
        Me.CalibrationMenuTextBox.Size = New System.Drawing.Size(80, 14)
        Me.CalibrationMenuTextBox.TabIndex = 27
        Me.CalibrationMenuTextBox.Tag = "MenuItem"
        Me.CalibrationMenuTextBox.Visible = False
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(373, 407)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(248, 29)
        Me.Button2.TabIndex = 31
        Me.Button2.Text = "Run and close all post processors"
        Me.ToolTip1.SetToolTip(Me.Button2, "Runs all of the post processors in the list.")
        Me.Button2.UseVisualStyleBackColor = True
        '
        'VNAUncertainty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(721, 538)
        Me.Controls.Add(Me.CalibrationMenuTextBox)
        Me.Controls.Add(Me.ErrorReportTextBox)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.SplitContainer2)
        Me.HelpProvider1.SetHelpKeyword(Me, "10")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(737, 698)
        Me.MinimumSize = New System.Drawing.Size(737, 573)
        Me.Name = "VNAUncertainty"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "VNA Uncertainty Calculator"
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBoxDUT5.ResumeLayout(False)
        Me.GroupBoxDUT4.ResumeLayout(False)
        Me.GroupBoxDUT1.ResumeLayout(False)
        Me.GroupBoxDUT8.ResumeLayout(False)
        Me.GroupBoxDUT7.ResumeLayout(False)
        Me.GroupBoxDUT6.ResumeLayout(False)
        Me.GroupBoxPort2.ResumeLayout(False)
        Me.GroupBoxPort7.ResumeLayout(False)
        Me.GroupBoxPort4.ResumeLayout(False)
        Me.GroupBoxPort5.ResumeLayout(False)
        Me.GroupBoxPort1.ResumeLayout(False)
        Me.GroupBoxPort8.ResumeLayout(False)
        Me.GroupBoxPort6.ResumeLayout(False)
        Me.GroupBoxPort3.ResumeLayout(False)
        Me.GroupBoxDUT3.ResumeLayout(False)
        Me.GroupBoxDUT2.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.MeasurementNotes.ResumeLayout(False)
        Me.MeasurementNotes.PerformLayout()
        Me.CalKitDescription.ResumeLayout(False)
        Me.CalKitDescription.PerformLayout()
        Me.CalibrationEngineDescription.ResumeLayout(False)
        Me.CalibrationEngineDescription.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.AfterPowerPhaseCalibrationBox.ResumeLayout(False)
        Me.AfterPowerPhaseCalibrationBox.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.AfterPMAdaptBox.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BeforePowerPhaseCalibrationBox.ResumeLayout(False)
        Me.BeforeHPRMeasurement.ResumeLayout(False)
        Me.BeforePMMeasurement.ResumeLayout(False)
        Me.BeforeHPRAmplitude.ResumeLayout(False)
        Me.BeforePMAmplitude.ResumeLayout(False)
        Me.BeforeHPRMismatch.ResumeLayout(False)
        Me.BeforePMMismatch.ResumeLayout(False)
        Me.BeforeHPRAdaptBox.ResumeLayout(False)
        Me.BeforePMAdaptBox.ResumeLayout(False)
        CType(Me.BeforePowerAdapt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
