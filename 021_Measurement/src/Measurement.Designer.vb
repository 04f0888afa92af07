Partial Class Measurement
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Measurement))
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlotFillsFormToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalculateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsVNADefinitionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonteCarloOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfidenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfidenceLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.ResamplingConfidenceIntervalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResampleConfInterval = New System.Windows.Forms.ToolStripTextBox()
        Me.NumberOfResamplesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NResample = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.NumberOfHistogramBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HistogramBins = New System.Windows.Forms.ToolStripTextBox()
        Me.PlotProbabilityDensityFunctionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberMCSims = New System.Windows.Forms.ToolStripTextBox()
        Me.OtherOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProvenanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreatedByToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreatedByUserName = New System.Windows.Forms.ToolStripTextBox()
        Me.CreatedByProgram = New System.Windows.Forms.ToolStripTextBox()
        Me.CreatedByVersion = New System.Windows.Forms.ToolStripTextBox()
        Me.CreatedByDate = New System.Windows.Forms.ToolStripTextBox()
        Me.CreatedByFirstFileName = New System.Windows.Forms.ToolStripTextBox()
        Me.CreatedByUpdatedFileName = New System.Windows.Forms.ToolStripTextBox()
        Me.CreatedFromToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreatedFromFirstFileName = New System.Windows.Forms.ToolStripTextBox()
        Me.CreatedFromUpdatedFileName = New System.Windows.Forms.ToolStripTextBox()
        Me.MyVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MyVersion = New System.Windows.Forms.ToolStripTextBox()
        Me.StringUsedToIndicateCommentsInSavedResults = New System.Windows.Forms.ToolStripMenuItem()
        Me.CommentIndicatorText = New System.Windows.Forms.ToolStripTextBox()
        Me.MeasurementConditionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DoubleclickToAddConditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewConditionName = New System.Windows.Forms.ToolStripTextBox()
        Me.DoubleclickToClearConditionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MDIFFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MDIFBlockIndex = New System.Windows.Forms.ToolStripTextBox()
        Me.RunPCAAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberOfComponentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Num_PCA_Components = New System.Windows.Forms.ToolStripTextBox()
        Me.Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Process1 = New System.Diagnostics.Process()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.MeasurementDocumentation = New System.Windows.Forms.TextBox()
        Me.NPortsTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MeasurementName = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ZedGraphControl1 = New ZedGraph.ZedGraphControl()
        Me.SmithFrequency = New System.Windows.Forms.ComboBox()
        Me.SaveToDisk = New System.Windows.Forms.Button()
        Me.SelectCurvesComboBox = New System.Windows.Forms.ComboBox()
        Me.PlotTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.SParamSelectComboBox = New System.Windows.Forms.ComboBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(239, 26)
        Me.ToolStripMenuItem1.Text = "Edit"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(236, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(239, 26)
        Me.ToolStripMenuItem2.Text = "Create new"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(239, 26)
        Me.ToolStripMenuItem3.Text = "&Browse for existing"
        '
        'PasteToolStripMenuItem1
        '
        Me.PasteToolStripMenuItem1.Name = "PasteToolStripMenuItem1"
        Me.PasteToolStripMenuItem1.Size = New System.Drawing.Size(239, 26)
        Me.PasteToolStripMenuItem1.Text = "Paste"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(239, 26)
        Me.ToolStripMenuItem4.Text = "Delete"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 672)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(937, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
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
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem, Me.CalculateToolStripMenuItem, Me.MonteCarloOptionsToolStripMenuItem, Me.OtherOptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(937, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.toolStripSeparator, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.toolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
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
        Me.SaveToolStripMenuItem.Tag = ""
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.SaveAsToolStripMenuItem.Tag = ""
        Me.SaveAsToolStripMenuItem.Text = "Save &As"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(143, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlotFillsFormToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'PlotFillsFormToolStripMenuItem
        '
        Me.PlotFillsFormToolStripMenuItem.CheckOnClick = True
        Me.PlotFillsFormToolStripMenuItem.Name = "PlotFillsFormToolStripMenuItem"
        Me.PlotFillsFormToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.PlotFillsFormToolStripMenuItem.Tag = "MenuItem"
        Me.PlotFillsFormToolStripMenuItem.Text = "Plot fills form"
        Me.PlotFillsFormToolStripMenuItem.ToolTipText = "Check this box to view larger plots."
        '
        'CalculateToolStripMenuItem
        '
        Me.CalculateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlotToolStripMenuItem, Me.SaveAllToolStripMenuItem, Me.SaveAsVNADefinitionsToolStripMenuItem})
        Me.CalculateToolStripMenuItem.Name = "CalculateToolStripMenuItem"
        Me.CalculateToolStripMenuItem.Size = New System.Drawing.Size(89, 20)
        Me.CalculateToolStripMenuItem.Text = "&S-Parameters"
        '
        'PlotToolStripMenuItem
        '
        Me.PlotToolStripMenuItem.Name = "PlotToolStripMenuItem"
        Me.PlotToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.PlotToolStripMenuItem.Text = "Plot summary"
        '
        'SaveAllToolStripMenuItem
        '
        Me.SaveAllToolStripMenuItem.Name = "SaveAllToolStripMenuItem"
        Me.SaveAllToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SaveAllToolStripMenuItem.Text = "Save summary"
        '
        'SaveAsVNADefinitionsToolStripMenuItem
        '
        Me.SaveAsVNADefinitionsToolStripMenuItem.Name = "SaveAsVNADefinitionsToolStripMenuItem"
        Me.SaveAsVNADefinitionsToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SaveAsVNADefinitionsToolStripMenuItem.Text = "Save as VNA Definitions"
        '
        'MonteCarloOptionsToolStripMenuItem
        '
        Me.MonteCarloOptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfidenceToolStripMenuItem, Me.ToolStripSeparator7, Me.ResamplingConfidenceIntervalToolStripMenuItem, Me.NumberOfResamplesToolStripMenuItem, Me.ToolStripSeparator6, Me.NumberOfHistogramBToolStripMenuItem, Me.PlotProbabilityDensityFunctionToolStripMenuItem, Me.ToolStripSeparator2, Me.SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem})
        Me.MonteCarloOptionsToolStripMenuItem.Name = "MonteCarloOptionsToolStripMenuItem"
        Me.MonteCarloOptionsToolStripMenuItem.Size = New System.Drawing.Size(132, 20)
        Me.MonteCarloOptionsToolStripMenuItem.Text = "Monte-Carlo Options"
        '
        'ConfidenceToolStripMenuItem
        '
        Me.ConfidenceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfidenceLimit})
        Me.ConfidenceToolStripMenuItem.Name = "ConfidenceToolStripMenuItem"
        Me.ConfidenceToolStripMenuItem.Size = New System.Drawing.Size(396, 22)
        Me.ConfidenceToolStripMenuItem.Text = "Confidence interval for Monte-Carlo and Sensitivity Analysis"
        Me.ConfidenceToolStripMenuItem.ToolTipText = "Set the confidence limit for the Monte-Carlo and Sensitivity Analysis in percent"
        '
        'ConfidenceLimit
        '
        Me.ConfidenceLimit.Name = "ConfidenceLimit"
        Me.ConfidenceLimit.Size = New System.Drawing.Size(100, 23)
        Me.ConfidenceLimit.Tag = "MenuItem"
        Me.ConfidenceLimit.Text = "95"
        Me.ConfidenceLimit.ToolTipText = "Set the confidence limit for the Monte-Carlo and Sensitivity Analysis in percent" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ResamplingConfidenceIntervalToolStripMenuItem
        '
        Me.ResamplingConfidenceIntervalToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResampleConfInterval})
        Me.ResamplingConfidenceIntervalToolStripMenuItem.Name = "ResamplingConfidenceIntervalToolStripMenuItem"
        Me.ResamplingConfidenceIntervalToolStripMenuItem.Size = New System.Drawing.Size(396, 22)
        Me.ResamplingConfidenceIntervalToolStripMenuItem.Text = "Monte-Carlo-confidence interval"
        Me.ResamplingConfidenceIntervalToolStripMenuItem.ToolTipText = "The Monte-Carlo-convergence conficence interval"
        '
        'ResampleConfInterval
        '
        Me.ResampleConfInterval.Name = "ResampleConfInterval"
        Me.ResampleConfInterval.Size = New System.Drawing.Size(100, 23)
        Me.ResampleConfInterval.Tag = "MenuItem"
        Me.ResampleConfInterval.Text = "95"
        Me.ResampleConfInterval.ToolTipText = "The Monte-Carlo-convergence confidence interval (percent)"
        '
        'NumberOfResamplesToolStripMenuItem
        '
        Me.NumberOfResamplesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NResample})
        Me.NumberOfResamplesToolStripMenuItem.Name = "NumberOfResamplesToolStripMenuItem"
        Me.NumberOfResamplesToolStripMenuItem.Size = New System.Drawing.Size(396, 22)
        Me.NumberOfResamplesToolStripMenuItem.Text = "Number of resamples"
        Me.NumberOfResamplesToolStripMenuItem.ToolTipText = "Number of times the Monte-Carlo results are resampled"
        '
        'NResample
        '
        Me.NResample.Name = "NResample"
        Me.NResample.Size = New System.Drawing.Size(100, 23)
        Me.NResample.Tag = "MenuItem"
        Me.NResample.Text = "1000"
        Me.NResample.ToolTipText = "Number of times the Monte-Carlo results are resampled"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(393, 6)
        '
        'NumberOfHistogramBToolStripMenuItem
        '
        Me.NumberOfHistogramBToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HistogramBins})
        Me.NumberOfHistogramBToolStripMenuItem.Name = "NumberOfHistogramBToolStripMenuItem"
        Me.NumberOfHistogramBToolStripMenuItem.Size = New System.Drawing.Size(396, 22)
        Me.NumberOfHistogramBToolStripMenuItem.Text = "Number of histogram bins"
        Me.NumberOfHistogramBToolStripMenuItem.ToolTipText = "Set the number of bins used in the Histograms."
        '
        'HistogramBins
        '
        Me.HistogramBins.Name = "HistogramBins"
        Me.HistogramBins.Size = New System.Drawing.Size(100, 23)
        Me.HistogramBins.Tag = "MenuItem"
        Me.HistogramBins.Text = "20"
        Me.HistogramBins.ToolTipText = "Set the number of bins used in the Histograms."
        '
        'PlotProbabilityDensityFunctionToolStripMenuItem
        '
        Me.PlotProbabilityDensityFunctionToolStripMenuItem.CheckOnClick = True
        Me.PlotProbabilityDensityFunctionToolStripMenuItem.Name = "PlotProbabilityDensityFunctionToolStripMenuItem"
        Me.PlotProbabilityDensityFunctionToolStripMenuItem.Size = New System.Drawing.Size(396, 22)
        Me.PlotProbabilityDensityFunctionToolStripMenuItem.Tag = "MenuItem"
        Me.PlotProbabilityDensityFunctionToolStripMenuItem.Text = "Plot probability density function"
        Me.PlotProbabilityDensityFunctionToolStripMenuItem.ToolTipText = "Check t oplot the probability density function instead of the number of occurance" &
    "s."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(393, 6)
        '
        'SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem
        '
        Me.SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberMCSims})
        Me.SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem.Name = "SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem"
        Me.SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem.Size = New System.Drawing.Size(396, 22)
        Me.SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem.Text = "Synthesize Monte-Carlo simulations from sensititvity analysis"
        Me.SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem.ToolTipText = resources.GetString("SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem.ToolT" &
    "ipText")
        '
        'NumberMCSims
        '
        Me.NumberMCSims.Name = "NumberMCSims"
        Me.NumberMCSims.Size = New System.Drawing.Size(100, 23)
        Me.NumberMCSims.Tag = "MenuItem"
        Me.NumberMCSims.Text = "1000"
        Me.NumberMCSims.ToolTipText = "The number of new Monte-Carlo simuations that are created from the sensitivity an" &
    "alysis."
        '
        'OtherOptionsToolStripMenuItem
        '
        Me.OtherOptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProvenanceToolStripMenuItem, Me.StringUsedToIndicateCommentsInSavedResults, Me.MeasurementConditionsToolStripMenuItem, Me.MDIFFilesToolStripMenuItem, Me.RunPCAAnalysisToolStripMenuItem, Me.Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem})
        Me.OtherOptionsToolStripMenuItem.Name = "OtherOptionsToolStripMenuItem"
        Me.OtherOptionsToolStripMenuItem.Size = New System.Drawing.Size(104, 20)
        Me.OtherOptionsToolStripMenuItem.Text = "General Options"
        '
        'ProvenanceToolStripMenuItem
        '
        Me.ProvenanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreatedByToolStripMenuItem, Me.CreatedFromToolStripMenuItem, Me.MyVersionToolStripMenuItem})
        Me.ProvenanceToolStripMenuItem.Name = "ProvenanceToolStripMenuItem"
        Me.ProvenanceToolStripMenuItem.Size = New System.Drawing.Size(329, 22)
        Me.ProvenanceToolStripMenuItem.Text = "Provenance"
        Me.ProvenanceToolStripMenuItem.ToolTipText = "Information on the provenance of this corrected measurement."
        '
        'CreatedByToolStripMenuItem
        '
        Me.CreatedByToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreatedByUserName, Me.CreatedByProgram, Me.CreatedByVersion, Me.CreatedByDate, Me.CreatedByFirstFileName, Me.CreatedByUpdatedFileName})
        Me.CreatedByToolStripMenuItem.Name = "CreatedByToolStripMenuItem"
        Me.CreatedByToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CreatedByToolStripMenuItem.Text = "Created by"
        Me.CreatedByToolStripMenuItem.ToolTipText = "Information on the program and menu that created this corrected measurement."
        '
        'CreatedByUserName
        '
        Me.CreatedByUserName.Name = "CreatedByUserName"
        Me.CreatedByUserName.ReadOnly = True
        Me.CreatedByUserName.Size = New System.Drawing.Size(100, 23)
        Me.CreatedByUserName.Tag = "MenuItemNew"
        '
        'CreatedByProgram
        '
        Me.CreatedByProgram.Name = "CreatedByProgram"
        Me.CreatedByProgram.ReadOnly = True
        Me.CreatedByProgram.Size = New System.Drawing.Size(100, 23)
        Me.CreatedByProgram.Tag = "MenuItemNew"
        Me.CreatedByProgram.ToolTipText = "The type of program that created this corrected measurement."
        '
        'CreatedByVersion
        '
        Me.CreatedByVersion.Name = "CreatedByVersion"
        Me.CreatedByVersion.ReadOnly = True
        Me.CreatedByVersion.Size = New System.Drawing.Size(100, 23)
        Me.CreatedByVersion.Tag = "MenuItemNew"
        Me.CreatedByVersion.ToolTipText = "The version of program that created this corrected measurement."
        '
        'CreatedByDate
        '
        Me.CreatedByDate.Name = "CreatedByDate"
        Me.CreatedByDate.ReadOnly = True
        Me.CreatedByDate.Size = New System.Drawing.Size(100, 23)
        Me.CreatedByDate.Tag = "MenuItemNew"
        Me.CreatedByDate.ToolTipText = "Date upon which this corrected measurement wa created."
        '
        'CreatedByFirstFileName
        '
        Me.CreatedByFirstFileName.Name = "CreatedByFirstFileName"
        Me.CreatedByFirstFileName.ReadOnly = True
        Me.CreatedByFirstFileName.Size = New System.Drawing.Size(100, 23)
        Me.CreatedByFirstFileName.Tag = "MenuItemNew"
        Me.CreatedByFirstFileName.ToolTipText = "The location of the first menu that created this corrected measurement." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Click or double" &
    "-click to load this file."
        '
        'CreatedByUpdatedFileName
        '
        Me.CreatedByUpdatedFileName.Name = "CreatedByUpdatedFileName"
        Me.CreatedByUpdatedFileName.ReadOnly = True
        Me.CreatedByUpdatedFileName.Size = New System.Drawing.Size(100, 23)
        Me.CreatedByUpdatedFileName.Tag = "MenuItemNew"
        Me.CreatedByUpdatedFileName.ToolTipText = "The updated location of the menu that created this corrected measurement." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Click or double-click" &
    " to load this file."
        '
        'CreatedFromToolStripMenuItem
        '
        Me.CreatedFromToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreatedFromFirstFileName, Me.CreatedFromUpdatedFileName})
        Me.CreatedFromToolStripMenuItem.Name = "CreatedFromToolStripMenuItem"
        Me.CreatedFromToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.CreatedFromToolStripMenuItem.Text = "Created from"
        Me.CreatedFromToolStripMenuItem.ToolTipText = "Information on the measurement from which corrected measurement was created." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "There will be no entry here if t" &
    "here was not a particular measurement from which this file was created."
        '
        'CreatedFromFirstFileName
        '
        Me.CreatedFromFirstFileName.Name = "CreatedFromFirstFileName"
        Me.CreatedFromFirstFileName.ReadOnly = True
        Me.CreatedFromFirstFileName.Size = New System.Drawing.Size(100, 23)
        Me.CreatedFromFirstFileName.Tag = "MenuItemNew"
        Me.CreatedFromFirstFileName.ToolTipText = "The location of the measurement from which this measuement was created." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "There is not always a part" &
    "icular measurement from which new measurements are created." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Click or double-click to load this file" &
    "."
        '
        'CreatedFromUpdatedFileName
        '
        Me.CreatedFromUpdatedFileName.Name = "CreatedFromUpdatedFileName"
        Me.CreatedFromUpdatedFileName.Size = New System.Drawing.Size(100, 23)
        Me.CreatedFromUpdatedFileName.Tag = "MenuItemNew"
        Me.CreatedFromUpdatedFileName.ToolTipText = resources.GetString("CreatedFromUpdatedFileName.ToolTipText")
        '
        'MyVersionToolStripMenuItem
        '
        Me.MyVersionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyVersion})
        Me.MyVersionToolStripMenuItem.Name = "MyVersionToolStripMenuItem"
        Me.MyVersionToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        Me.MyVersionToolStripMenuItem.Text = "My version"
        '
        'MyVersion
        '
        Me.MyVersion.Name = "MyVersion"
        Me.MyVersion.ReadOnly = True
        Me.MyVersion.Size = New System.Drawing.Size(100, 23)
        Me.MyVersion.Tag = "MenuItem"
        Me.MyVersion.ToolTipText = "The version number of this program."
        '
        'StringUsedToIndicateCommentsInSavedResults
        '
        Me.StringUsedToIndicateCommentsInSavedResults.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommentIndicatorText})
        Me.StringUsedToIndicateCommentsInSavedResults.Name = "StringUsedToIndicateCommentsInSavedResults"
        Me.StringUsedToIndicateCommentsInSavedResults.Size = New System.Drawing.Size(329, 22)
        Me.StringUsedToIndicateCommentsInSavedResults.Text = "Comment indicator"
        Me.StringUsedToIndicateCommentsInSavedResults.ToolTipText = "The string that is placed at the begining of comments when output is saved using " &
    "the lower-left save button on the front panel." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The default is a ""!"" but common choices are ""#"" an" &
    "d ""%""." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'CommentIndicatorText
        '
        Me.CommentIndicatorText.Name = "CommentIndicatorText"
        Me.CommentIndicatorText.Size = New System.Drawing.Size(100, 23)
        Me.CommentIndicatorText.Tag = "MenuItem"
        Me.CommentIndicatorText.Text = "!"
        Me.CommentIndicatorText.ToolTipText = "The string that is placed at the begining of comments when output is saved using " &
    "the lower-left save button on the front panel." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The default is a ""!"" but common choices are ""#"" an" &
    "d ""%""."
        '
        'MeasurementConditionsToolStripMenuItem
        '
        Me.MeasurementConditionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DoubleclickToAddConditionToolStripMenuItem, Me.DoubleclickToClearConditionsToolStripMenuItem})
        Me.MeasurementConditionsToolStripMenuItem.Name = "MeasurementConditionsToolStripMenuItem"
        Me.MeasurementConditionsToolStripMenuItem.Size = New System.Drawing.Size(329, 22)
        Me.MeasurementConditionsToolStripMenuItem.Text = "Measurement conditions"
        '
        'DoubleclickToAddConditionToolStripMenuItem
        '
        Me.DoubleclickToAddConditionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewConditionName})
        Me.DoubleclickToAddConditionToolStripMenuItem.Name = "DoubleclickToAddConditionToolStripMenuItem"
        Me.DoubleclickToAddConditionToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.DoubleclickToAddConditionToolStripMenuItem.Text = "Click to add condition"
        '
        'NewConditionName
        '
        Me.NewConditionName.Name = "NewConditionName"
        Me.NewConditionName.Size = New System.Drawing.Size(100, 23)
        Me.NewConditionName.Text = "Bias"
        '
        'DoubleclickToClearConditionsToolStripMenuItem
        '
        Me.DoubleclickToClearConditionsToolStripMenuItem.Name = "DoubleclickToClearConditionsToolStripMenuItem"
        Me.DoubleclickToClearConditionsToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.DoubleclickToClearConditionsToolStripMenuItem.Text = "Click to clear conditions"
        '
        'MDIFFilesToolStripMenuItem
        '
        Me.MDIFFilesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MDIFBlockIndex})
        Me.MDIFFilesToolStripMenuItem.Name = "MDIFFilesToolStripMenuItem"
        Me.MDIFFilesToolStripMenuItem.Size = New System.Drawing.Size(329, 22)
        Me.MDIFFilesToolStripMenuItem.Text = "MDIF files"
        Me.MDIFFilesToolStripMenuItem.ToolTipText = "The index of the block in the MDIF file that you want to look at in this viewer."
        '
        'MDIFBlockIndex
        '
        Me.MDIFBlockIndex.Name = "MDIFBlockIndex"
        Me.MDIFBlockIndex.Size = New System.Drawing.Size(100, 23)
        Me.MDIFBlockIndex.Tag = "MenuItem"
        Me.MDIFBlockIndex.Text = "0"
        Me.MDIFBlockIndex.ToolTipText = "The index of the block in the MDIF file that you want to look at in this viewer."
        '
        'RunPCAAnalysisToolStripMenuItem
        '
        Me.RunPCAAnalysisToolStripMenuItem.DoubleClickEnabled = True
        Me.RunPCAAnalysisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberOfComponentsToolStripMenuItem})
        Me.RunPCAAnalysisToolStripMenuItem.Name = "RunPCAAnalysisToolStripMenuItem"
        Me.RunPCAAnalysisToolStripMenuItem.Size = New System.Drawing.Size(329, 22)
        Me.RunPCAAnalysisToolStripMenuItem.Text = "Run PCA Analysis"
        Me.RunPCAAnalysisToolStripMenuItem.ToolTipText = resources.GetString("RunPCAAnalysisToolStripMenuItem.ToolTipText")
        '
        'NumberOfComponentsToolStripMenuItem
        '
        Me.NumberOfComponentsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Num_PCA_Components})
        Me.NumberOfComponentsToolStripMenuItem.Name = "NumberOfComponentsToolStripMenuItem"
        Me.NumberOfComponentsToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.NumberOfComponentsToolStripMenuItem.Text = "Number of components"
        Me.NumberOfComponentsToolStripMenuItem.ToolTipText = "Input the number of PCA components to keep in the principle-component analysis"
        '
        'Num_PCA_Components
        '
        Me.Num_PCA_Components.Name = "Num_PCA_Components"
        Me.Num_PCA_Components.Size = New System.Drawing.Size(100, 23)
        Me.Num_PCA_Components.Tag = "MenuItem"
        Me.Num_PCA_Components.Text = "2"
        Me.Num_PCA_Components.ToolTipText = "Input the number of PCA components to keep in the principle-component analysis"
        '
        'Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem
        '
        Me.Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem.DoubleClickEnabled = True
        Me.Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem.Name = "Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem"
        Me.Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem.Size = New System.Drawing.Size(329, 22)
        Me.Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem.Text = "Create .s1p or .s2p file in Keysight .sdatcv format"
        Me.Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem.ToolTipText = "Click to create a keysight .sdatcv file"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.toolStripSeparator5, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.ContentsToolStripMenuItem.Text = "Help"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(113, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "meas"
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
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(152, 26)
        Me.ToolStripMenuItem7.Text = "&Browse"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(149, 6)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(152, 26)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(152, 26)
        Me.ToolStripMenuItem8.Text = "Paste"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(152, 26)
        Me.ToolStripMenuItem9.Text = "Delete"
        '
        'SplitContainer2
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SplitContainer2, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.SplitContainer2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 34)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(2, 81, 2, 81)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox4)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox5)
        Me.SplitContainer2.Panel1.Controls.Add(Me.NPortsTextBox)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer2.Panel1.Controls.Add(Me.MeasurementName)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox3)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer1)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2, True)
        Me.SplitContainer2.Size = New System.Drawing.Size(926, 653)
        Me.SplitContainer2.SplitterDistance = 255
        Me.SplitContainer2.SplitterWidth = 3
        Me.SplitContainer2.TabIndex = 15
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Panel4)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox4, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox4.Location = New System.Drawing.Point(2, 409)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox4, True)
        Me.GroupBox4.Size = New System.Drawing.Size(242, 144)
        Me.GroupBox4.TabIndex = 29
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "List of measurement conditions"
        Me.ToolTip2.SetToolTip(Me.GroupBox4, "Drop measurement conditions here.")
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.Panel4, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel4.Location = New System.Drawing.Point(2, 15)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.HelpProvider1.SetShowHelp(Me.Panel4, True)
        Me.Panel4.Size = New System.Drawing.Size(238, 127)
        Me.Panel4.TabIndex = 0
        Me.ToolTip2.SetToolTip(Me.Panel4, "Drop measurement conditions here")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.MeasurementDocumentation)
        Me.GroupBox5.Location = New System.Drawing.Point(2, 558)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(242, 92)
        Me.GroupBox5.TabIndex = 28
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Documentation"
        '
        'MeasurementDocumentation
        '
        Me.MeasurementDocumentation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MeasurementDocumentation.Location = New System.Drawing.Point(3, 16)
        Me.MeasurementDocumentation.Multiline = True
        Me.MeasurementDocumentation.Name = "MeasurementDocumentation"
        Me.MeasurementDocumentation.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.MeasurementDocumentation.Size = New System.Drawing.Size(236, 73)
        Me.MeasurementDocumentation.TabIndex = 0
        Me.MeasurementDocumentation.Tag = "MenuItemNew"
        Me.ToolTip2.SetToolTip(Me.MeasurementDocumentation, "Measurement documentation.")
        '
        'NPortsTextBox
        '
        Me.NPortsTextBox.Location = New System.Drawing.Point(191, 4)
        Me.NPortsTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.NPortsTextBox.Name = "NPortsTextBox"
        Me.NPortsTextBox.ReadOnly = True
        Me.NPortsTextBox.Size = New System.Drawing.Size(58, 20)
        Me.NPortsTextBox.TabIndex = 24
        Me.NPortsTextBox.Tag = "MenuItem"
        Me.ToolTip2.SetToolTip(Me.NPortsTextBox, "Press F1 for help.")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.Label4, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.Label4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label4.Location = New System.Drawing.Point(2, 6)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.HelpProvider1.SetShowHelp(Me.Label4, True)
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Name"
        Me.ToolTip2.SetToolTip(Me.Label4, "Press F1 for help.")
        '
        'MeasurementName
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MeasurementName, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.MeasurementName, System.Windows.Forms.HelpNavigator.TopicId)
        Me.MeasurementName.Location = New System.Drawing.Point(40, 4)
        Me.MeasurementName.Margin = New System.Windows.Forms.Padding(2)
        Me.MeasurementName.Name = "MeasurementName"
        Me.HelpProvider1.SetShowHelp(Me.MeasurementName, True)
        Me.MeasurementName.Size = New System.Drawing.Size(147, 20)
        Me.MeasurementName.TabIndex = 19
        Me.MeasurementName.Tag = "MenuItem"
        Me.MeasurementName.Text = "Name"
        Me.ToolTip2.SetToolTip(Me.MeasurementName, "Press F1 for help.")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Panel2)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox3, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox3.Location = New System.Drawing.Point(2, 263)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(246, 142)
        Me.GroupBox3.TabIndex = 23
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "List of Monte-Carlo simulations"
        Me.ToolTip2.SetToolTip(Me.GroupBox3, "Press F1 for help.")
        '
        'Panel2
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Panel2, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel2.Location = New System.Drawing.Point(2, 21)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.HelpProvider1.SetShowHelp(Me.Panel2, True)
        Me.Panel2.Size = New System.Drawing.Size(239, 117)
        Me.Panel2.TabIndex = 0
        Me.ToolTip2.SetToolTip(Me.Panel2, "Press F1 for help.")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel3)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox2.Location = New System.Drawing.Point(2, 27)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(246, 86)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Nominal result"
        Me.ToolTip2.SetToolTip(Me.GroupBox2, "Press F1 for help.")
        '
        'Panel3
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Panel3, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel3.Location = New System.Drawing.Point(2, 17)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.HelpProvider1.SetShowHelp(Me.Panel3, True)
        Me.Panel3.Size = New System.Drawing.Size(239, 65)
        Me.Panel3.TabIndex = 22
        Me.ToolTip2.SetToolTip(Me.Panel3, "Press F1 for help.")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 119)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(246, 142)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "List of results from sensitivity analysis"
        Me.ToolTip2.SetToolTip(Me.GroupBox1, "Press F1 for help.")
        '
        'Panel1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Panel1, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel1.Location = New System.Drawing.Point(2, 18)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.HelpProvider1.SetShowHelp(Me.Panel1, True)
        Me.Panel1.Size = New System.Drawing.Size(239, 117)
        Me.Panel1.TabIndex = 0
        Me.ToolTip2.SetToolTip(Me.Panel1, "Press F1 for help.")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ZedGraphControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SmithFrequency)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SaveToDisk)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SelectCurvesComboBox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PlotTypeComboBox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SParamSelectComboBox)
        Me.SplitContainer1.Size = New System.Drawing.Size(668, 653)
        Me.SplitContainer1.SplitterDistance = 625
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 0
        '
        'ZedGraphControl1
        '
        Me.ZedGraphControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.ZedGraphControl1, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.ZedGraphControl1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ZedGraphControl1.Location = New System.Drawing.Point(0, 0)
        Me.ZedGraphControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.ZedGraphControl1.Name = "ZedGraphControl1"
        Me.ZedGraphControl1.ScrollGrace = 0R
        Me.ZedGraphControl1.ScrollMaxX = 0R
        Me.ZedGraphControl1.ScrollMaxY = 0R
        Me.ZedGraphControl1.ScrollMaxY2 = 0R
        Me.ZedGraphControl1.ScrollMinX = 0R
        Me.ZedGraphControl1.ScrollMinY = 0R
        Me.ZedGraphControl1.ScrollMinY2 = 0R
        Me.HelpProvider1.SetShowHelp(Me.ZedGraphControl1, True)
        Me.ZedGraphControl1.Size = New System.Drawing.Size(668, 625)
        Me.ZedGraphControl1.TabIndex = 2
        '
        'SmithFrequency
        '
        Me.SmithFrequency.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.SmithFrequency, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.SmithFrequency, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SmithFrequency.Location = New System.Drawing.Point(392, 1)
        Me.SmithFrequency.Margin = New System.Windows.Forms.Padding(2)
        Me.SmithFrequency.Name = "SmithFrequency"
        Me.HelpProvider1.SetShowHelp(Me.SmithFrequency, True)
        Me.SmithFrequency.Size = New System.Drawing.Size(183, 21)
        Me.SmithFrequency.TabIndex = 4
        Me.SmithFrequency.Tag = "MenuItem"
        Me.ToolTip2.SetToolTip(Me.SmithFrequency, "Press F1 for help.")
        '
        'SaveToDisk
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SaveToDisk, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.SaveToDisk, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SaveToDisk.Location = New System.Drawing.Point(579, 2)
        Me.SaveToDisk.Margin = New System.Windows.Forms.Padding(2)
        Me.SaveToDisk.Name = "SaveToDisk"
        Me.HelpProvider1.SetShowHelp(Me.SaveToDisk, True)
        Me.SaveToDisk.Size = New System.Drawing.Size(87, 20)
        Me.SaveToDisk.TabIndex = 3
        Me.SaveToDisk.Text = "Save"
        Me.ToolTip2.SetToolTip(Me.SaveToDisk, "Press F1 for help.")
        Me.SaveToDisk.UseVisualStyleBackColor = True
        '
        'SelectCurvesComboBox
        '
        Me.SelectCurvesComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.SelectCurvesComboBox, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.SelectCurvesComboBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SelectCurvesComboBox.Items.AddRange(New Object() {"Nominal Solution", "Sensitivity-analysis results", "Monte-Carlo results", "Std. uncertainties", "95% conf. intevals", "Statistical bias", "Compare std unc", "Compare conf intervals", "Summary", "Individual deviations", "Smith chart", "Histogram"})
        Me.SelectCurvesComboBox.Location = New System.Drawing.Point(244, 2)
        Me.SelectCurvesComboBox.Margin = New System.Windows.Forms.Padding(2)
        Me.SelectCurvesComboBox.Name = "SelectCurvesComboBox"
        Me.HelpProvider1.SetShowHelp(Me.SelectCurvesComboBox, True)
        Me.SelectCurvesComboBox.Size = New System.Drawing.Size(144, 21)
        Me.SelectCurvesComboBox.TabIndex = 2
        Me.SelectCurvesComboBox.Tag = ""
        Me.ToolTip2.SetToolTip(Me.SelectCurvesComboBox, "Press F1 for help.")
        '
        'PlotTypeComboBox
        '
        Me.PlotTypeComboBox.FormattingEnabled = True
        Me.PlotTypeComboBox.Location = New System.Drawing.Point(112, 2)
        Me.PlotTypeComboBox.Margin = New System.Windows.Forms.Padding(2)
        Me.PlotTypeComboBox.Name = "PlotTypeComboBox"
        Me.PlotTypeComboBox.Size = New System.Drawing.Size(128, 21)
        Me.PlotTypeComboBox.TabIndex = 1
        Me.PlotTypeComboBox.Tag = ""
        '
        'SParamSelectComboBox
        '
        Me.SParamSelectComboBox.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.SParamSelectComboBox, "16")
        Me.HelpProvider1.SetHelpNavigator(Me.SParamSelectComboBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SParamSelectComboBox.Location = New System.Drawing.Point(2, 2)
        Me.SParamSelectComboBox.Margin = New System.Windows.Forms.Padding(2)
        Me.SParamSelectComboBox.Name = "SParamSelectComboBox"
        Me.HelpProvider1.SetShowHelp(Me.SParamSelectComboBox, True)
        Me.SParamSelectComboBox.Size = New System.Drawing.Size(107, 21)
        Me.SParamSelectComboBox.TabIndex = 0
        Me.SParamSelectComboBox.Tag = ""
        Me.ToolTip2.SetToolTip(Me.SParamSelectComboBox, "Press F1 for help.")
        '
        'ToolTip2
        '
        Me.ToolTip2.ToolTipTitle = "Corrected measurement"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(393, 6)
        '
        'Measurement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(937, 694)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.SplitContainer2)
        Me.HelpProvider1.SetHelpKeyword(Me, "16")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(953, 678)
        Me.Name = "Measurement"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Corrected Measurement"
        Me.ToolTip2.SetToolTip(Me, "Press F1 for help.")
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
