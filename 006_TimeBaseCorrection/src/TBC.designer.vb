<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TBC
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TBC))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectResultsDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultsDirectory = New System.Windows.Forms.ToolStripTextBox()
        Me.SelectResultsNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultsName = New System.Windows.Forms.ToolStripTextBox()
        Me.Binary = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberMonteCarloSimulations = New System.Windows.Forms.ToolStripTextBox()
        Me.UpperGaussianLimitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpperGaussianLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.LowerGaussianLimitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LowerGaussianLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.VoltageToJitterRatioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VoltageToJitterRatio = New System.Windows.Forms.ToolStripTextBox()
        Me.NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberOfHarmonics = New System.Windows.Forms.ToolStripTextBox()
        Me.NumberOfPointsPerProcessingBlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberPointsPerBlock = New System.Windows.Forms.ToolStripTextBox()
        Me.NumberOfDriftcorrectionIterationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberDriftCorrectionIterations = New System.Windows.Forms.ToolStripTextBox()
        Me.InterpolationTimeGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartTimensToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartTime = New System.Windows.Forms.ToolStripTextBox()
        Me.TimeIntervalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimeStep = New System.Windows.Forms.ToolStripTextBox()
        Me.StopTimensToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberOfTimeGridPoints = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CalculateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.StandardReproduce = New System.Windows.Forms.RadioButton()
        Me.SubRepeatElimNegEigen = New System.Windows.Forms.RadioButton()
        Me.IncludeReproducibility = New System.Windows.Forms.CheckBox()
        Me.IncludeRepeatability = New System.Windows.Forms.CheckBox()
        Me.IncludeSystematic = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.FormMeanOfPowers = New System.Windows.Forms.CheckBox()
        Me.UncertInFirst = New System.Windows.Forms.RadioButton()
        Me.UncertInMean = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CommonSelections = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.TextBox_AuxFreq1 = New System.Windows.Forms.TextBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.TextBox_AuxFreq2 = New System.Windows.Forms.TextBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.TextBox_MeasFreq = New System.Windows.Forms.TextBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.ComboBox_MeasCol = New System.Windows.Forms.ComboBox()
        Me.CheckBox_ModulatedSignalCorrection = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Panel_AuxFreq = New System.Windows.Forms.Panel()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Panel_ScopeMeasurements = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.GroupBox2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 225)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(606, 311)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Measurements to be combined"
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "Press F1 for help.")
        '
        'Panel1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Panel1, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel1.Location = New System.Drawing.Point(2, 17)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.HelpProvider1.SetShowHelp(Me.Panel1, True)
        Me.Panel1.Size = New System.Drawing.Size(600, 290)
        Me.Panel1.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.Panel1, "Press F1 for help.")
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 610)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(646, 22)
        Me.StatusStrip1.TabIndex = 2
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
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(646, 24)
        Me.MenuStrip1.TabIndex = 3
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
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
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
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectResultsDirectoryToolStripMenuItem, Me.SelectResultsNameToolStripMenuItem, Me.Binary, Me.ToolStripSeparator3, Me.NumberOfMonteCarloSimulationsToolStripMenuItem, Me.UpperGaussianLimitToolStripMenuItem, Me.LowerGaussianLimitToolStripMenuItem, Me.ToolStripSeparator4, Me.VoltageToJitterRatioToolStripMenuItem, Me.NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem, Me.NumberOfPointsPerProcessingBlockToolStripMenuItem, Me.NumberOfDriftcorrectionIterationsToolStripMenuItem, Me.InterpolationTimeGridToolStripMenuItem, Me.ToolStripSeparator2, Me.CalculateToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.ToolsToolStripMenuItem.Text = "&Run"
        '
        'SelectResultsDirectoryToolStripMenuItem
        '
        Me.SelectResultsDirectoryToolStripMenuItem.CheckOnClick = True
        Me.SelectResultsDirectoryToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResultsDirectory})
        Me.SelectResultsDirectoryToolStripMenuItem.Name = "SelectResultsDirectoryToolStripMenuItem"
        Me.SelectResultsDirectoryToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.SelectResultsDirectoryToolStripMenuItem.Tag = "MenuItem"
        Me.SelectResultsDirectoryToolStripMenuItem.Text = "Override default results directory"
        '
        'ResultsDirectory
        '
        Me.ResultsDirectory.Name = "ResultsDirectory"
        Me.ResultsDirectory.Size = New System.Drawing.Size(600, 23)
        Me.ResultsDirectory.Tag = "MenuItem"
        Me.ResultsDirectory.ToolTipText = "The directory containing the results"
        '
        'SelectResultsNameToolStripMenuItem
        '
        Me.SelectResultsNameToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResultsName})
        Me.SelectResultsNameToolStripMenuItem.Name = "SelectResultsNameToolStripMenuItem"
        Me.SelectResultsNameToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.SelectResultsNameToolStripMenuItem.Text = "Select results name"
        '
        'ResultsName
        '
        Me.ResultsName.Name = "ResultsName"
        Me.ResultsName.Size = New System.Drawing.Size(100, 23)
        Me.ResultsName.Tag = "MenuItem"
        '
        'Binary
        '
        Me.Binary.CheckOnClick = True
        Me.Binary.Name = "Binary"
        Me.Binary.Size = New System.Drawing.Size(299, 22)
        Me.Binary.Tag = "MenuItem"
        Me.Binary.Text = "Save output files in binary format"
        Me.Binary.ToolTipText = "Files are saved in a binary format when checked." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The keyword ""_binary"" is app" & _
            "ended to the file extension." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Binary format files are faster to read, but are no" & _
            "t saved in archive files." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(296, 6)
        '
        'NumberOfMonteCarloSimulationsToolStripMenuItem
        '
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberMonteCarloSimulations})
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.Name = "NumberOfMonteCarloSimulationsToolStripMenuItem"
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.Text = "Number of Monte-Carlo simulations"
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.ToolTipText = "Select the number of Monte-Carlo simulations to generate." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only applies if the numb" & _
            "er of Monte-Carlo simulations is not set by input measurements." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'NumberMonteCarloSimulations
        '
        Me.NumberMonteCarloSimulations.Name = "NumberMonteCarloSimulations"
        Me.NumberMonteCarloSimulations.Size = New System.Drawing.Size(100, 23)
        Me.NumberMonteCarloSimulations.Tag = "MenuItem"
        Me.NumberMonteCarloSimulations.Text = "1000"
        Me.NumberMonteCarloSimulations.ToolTipText = "Select the number of Monte-Carlo simulations to generate." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only applies if the numb" & _
            "er of Monte-Carlo simulations is not set by input measurements."
        '
        'UpperGaussianLimitToolStripMenuItem
        '
        Me.UpperGaussianLimitToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpperGaussianLimit})
        Me.UpperGaussianLimitToolStripMenuItem.Name = "UpperGaussianLimitToolStripMenuItem"
        Me.UpperGaussianLimitToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.UpperGaussianLimitToolStripMenuItem.Text = "Upper Gaussian limit"
        '
        'UpperGaussianLimit
        '
        Me.UpperGaussianLimit.Name = "UpperGaussianLimit"
        Me.UpperGaussianLimit.Size = New System.Drawing.Size(100, 23)
        Me.UpperGaussianLimit.Tag = "MenuItem"
        Me.UpperGaussianLimit.Text = "3"
        Me.UpperGaussianLimit.ToolTipText = "The upper limit for the Gaussian distribution used to form the repeatability comp" & _
            "onent of the combined Monte-Carlo errors."
        '
        'LowerGaussianLimitToolStripMenuItem
        '
        Me.LowerGaussianLimitToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LowerGaussianLimit})
        Me.LowerGaussianLimitToolStripMenuItem.Name = "LowerGaussianLimitToolStripMenuItem"
        Me.LowerGaussianLimitToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.LowerGaussianLimitToolStripMenuItem.Text = "Lower Gaussian limit"
        '
        'LowerGaussianLimit
        '
        Me.LowerGaussianLimit.Name = "LowerGaussianLimit"
        Me.LowerGaussianLimit.Size = New System.Drawing.Size(100, 23)
        Me.LowerGaussianLimit.Tag = "MenuItem"
        Me.LowerGaussianLimit.Text = "3"
        Me.LowerGaussianLimit.ToolTipText = "The lower limit for the Gaussian distribution used to form the repeatability comp" & _
            "onent of the combined Monte-Carlo errors."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(296, 6)
        '
        'VoltageToJitterRatioToolStripMenuItem
        '
        Me.VoltageToJitterRatioToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VoltageToJitterRatio})
        Me.VoltageToJitterRatioToolStripMenuItem.Name = "VoltageToJitterRatioToolStripMenuItem"
        Me.VoltageToJitterRatioToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.VoltageToJitterRatioToolStripMenuItem.Text = "Relative voltage weighting (ns/V)^2"
        Me.VoltageToJitterRatioToolStripMenuItem.ToolTipText = resources.GetString("VoltageToJitterRatioToolStripMenuItem.ToolTipText")
        Me.VoltageToJitterRatioToolStripMenuItem.Visible = False
        '
        'VoltageToJitterRatio
        '
        Me.VoltageToJitterRatio.Name = "VoltageToJitterRatio"
        Me.VoltageToJitterRatio.Size = New System.Drawing.Size(100, 23)
        Me.VoltageToJitterRatio.Tag = "MenuItem"
        Me.VoltageToJitterRatio.Text = "0"
        Me.VoltageToJitterRatio.ToolTipText = resources.GetString("VoltageToJitterRatio.ToolTipText")
        '
        'NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem
        '
        Me.NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberOfHarmonics})
        Me.NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem.Name = "NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem"
        Me.NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem.Text = "Number of harmonics used to fit sinusoids"
        Me.NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem.ToolTipText = resources.GetString("NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem.ToolTipText")
        '
        'NumberOfHarmonics
        '
        Me.NumberOfHarmonics.Name = "NumberOfHarmonics"
        Me.NumberOfHarmonics.Size = New System.Drawing.Size(100, 23)
        Me.NumberOfHarmonics.Tag = "MenuItem"
        Me.NumberOfHarmonics.Text = "3"
        Me.NumberOfHarmonics.ToolTipText = resources.GetString("NumberOfHarmonics.ToolTipText")
        '
        'NumberOfPointsPerProcessingBlockToolStripMenuItem
        '
        Me.NumberOfPointsPerProcessingBlockToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberPointsPerBlock})
        Me.NumberOfPointsPerProcessingBlockToolStripMenuItem.Name = "NumberOfPointsPerProcessingBlockToolStripMenuItem"
        Me.NumberOfPointsPerProcessingBlockToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.NumberOfPointsPerProcessingBlockToolStripMenuItem.Text = "Number of points per waveform partition"
        Me.NumberOfPointsPerProcessingBlockToolStripMenuItem.ToolTipText = resources.GetString("NumberOfPointsPerProcessingBlockToolStripMenuItem.ToolTipText")
        '
        'NumberPointsPerBlock
        '
        Me.NumberPointsPerBlock.Name = "NumberPointsPerBlock"
        Me.NumberPointsPerBlock.Size = New System.Drawing.Size(100, 23)
        Me.NumberPointsPerBlock.Tag = "MenuItem"
        Me.NumberPointsPerBlock.Text = "0"
        Me.NumberPointsPerBlock.ToolTipText = resources.GetString("NumberPointsPerBlock.ToolTipText")
        '
        'NumberOfDriftcorrectionIterationsToolStripMenuItem
        '
        Me.NumberOfDriftcorrectionIterationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberDriftCorrectionIterations})
        Me.NumberOfDriftcorrectionIterationsToolStripMenuItem.Name = "NumberOfDriftcorrectionIterationsToolStripMenuItem"
        Me.NumberOfDriftcorrectionIterationsToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.NumberOfDriftcorrectionIterationsToolStripMenuItem.Text = "Number of drift-correction iterations"
        Me.NumberOfDriftcorrectionIterationsToolStripMenuItem.ToolTipText = "The number of drift-correction iterations." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "With each iteration, the averag" & _
            "ed pulse shape improves." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This makes the next drift-correction iteration mo" & _
            "re accurate." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The default value is 3."
        '
        'NumberDriftCorrectionIterations
        '
        Me.NumberDriftCorrectionIterations.Name = "NumberDriftCorrectionIterations"
        Me.NumberDriftCorrectionIterations.Size = New System.Drawing.Size(100, 23)
        Me.NumberDriftCorrectionIterations.Tag = "MenuItem"
        Me.NumberDriftCorrectionIterations.Text = "3"
        Me.NumberDriftCorrectionIterations.ToolTipText = "The number of drift-correction iterations." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "With each iteration, the averag" & _
            "ed pulse shape improves." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This makes the next drift-correction iteration mo" & _
            "re accurate." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The default value is 3."
        '
        'InterpolationTimeGridToolStripMenuItem
        '
        Me.InterpolationTimeGridToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartTimensToolStripMenuItem, Me.TimeIntervalToolStripMenuItem, Me.StopTimensToolStripMenuItem})
        Me.InterpolationTimeGridToolStripMenuItem.Name = "InterpolationTimeGridToolStripMenuItem"
        Me.InterpolationTimeGridToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.InterpolationTimeGridToolStripMenuItem.Text = "Oscilloscope-interpolation time grid"
        Me.InterpolationTimeGridToolStripMenuItem.ToolTipText = "Time grid used for oscillscope data interpolation." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The time origin will be res" & _
            "et to zero after the interpolation is complete."
        '
        'StartTimensToolStripMenuItem
        '
        Me.StartTimensToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartTime})
        Me.StartTimensToolStripMenuItem.Name = "StartTimensToolStripMenuItem"
        Me.StartTimensToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.StartTimensToolStripMenuItem.Text = "Start time (ns)"
        Me.StartTimensToolStripMenuItem.ToolTipText = "Time grid used for oscillscope data interpolation." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The time origin will be res" & _
            "et to zero after the interpolation is complete."
        '
        'StartTime
        '
        Me.StartTime.Name = "StartTime"
        Me.StartTime.Size = New System.Drawing.Size(100, 23)
        Me.StartTime.Tag = "MenuItem"
        Me.StartTime.ToolTipText = "Time grid used for oscillscope data interpolation." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The time origin will be res" & _
            "et to zero after the interpolation is complete."
        '
        'TimeIntervalToolStripMenuItem
        '
        Me.TimeIntervalToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TimeStep})
        Me.TimeIntervalToolStripMenuItem.Name = "TimeIntervalToolStripMenuItem"
        Me.TimeIntervalToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.TimeIntervalToolStripMenuItem.Text = "Time step (ns)"
        Me.TimeIntervalToolStripMenuItem.ToolTipText = "Time grid used for oscillscope data interpolation." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The time origin will be res" & _
            "et to zero after the interpolation is complete."
        '
        'TimeStep
        '
        Me.TimeStep.Name = "TimeStep"
        Me.TimeStep.Size = New System.Drawing.Size(100, 23)
        Me.TimeStep.Tag = "MenuItem"
        Me.TimeStep.ToolTipText = "Time grid used for oscillscope data interpolation." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The time origin will be res" & _
            "et to zero after the interpolation is complete."
        '
        'StopTimensToolStripMenuItem
        '
        Me.StopTimensToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberOfTimeGridPoints})
        Me.StopTimensToolStripMenuItem.Name = "StopTimensToolStripMenuItem"
        Me.StopTimensToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.StopTimensToolStripMenuItem.Text = "Number of points"
        Me.StopTimensToolStripMenuItem.ToolTipText = "Time grid used for oscillscope data interpolation." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The time origin will be res" & _
            "et to zero after the interpolation is complete."
        '
        'NumberOfTimeGridPoints
        '
        Me.NumberOfTimeGridPoints.Name = "NumberOfTimeGridPoints"
        Me.NumberOfTimeGridPoints.Size = New System.Drawing.Size(100, 23)
        Me.NumberOfTimeGridPoints.Tag = "MenuItem"
        Me.NumberOfTimeGridPoints.ToolTipText = "Time grid used for oscillscope data interpolation." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The time origin will be res" & _
            "et to zero after the interpolation is complete."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(296, 6)
        '
        'CalculateToolStripMenuItem
        '
        Me.CalculateToolStripMenuItem.Name = "CalculateToolStripMenuItem"
        Me.CalculateToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.CalculateToolStripMenuItem.Text = "Calculate"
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
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(606, 217)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "Press F1 for help.")
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.StandardReproduce)
        Me.GroupBox6.Controls.Add(Me.SubRepeatElimNegEigen)
        Me.GroupBox6.Controls.Add(Me.IncludeReproducibility)
        Me.GroupBox6.Controls.Add(Me.IncludeRepeatability)
        Me.GroupBox6.Controls.Add(Me.IncludeSystematic)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox6, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox6, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox6.Location = New System.Drawing.Point(334, 71)
        Me.GroupBox6.Name = "GroupBox6"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox6, True)
        Me.GroupBox6.Size = New System.Drawing.Size(266, 139)
        Me.GroupBox6.TabIndex = 3
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Uncertainties included in result"
        Me.ToolTip1.SetToolTip(Me.GroupBox6, "Select the uncertainties to be included." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Red indicates that the selecti" & _
                "on is not consistent with the common choice selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for " & _
                "help.")
        '
        'StandardReproduce
        '
        Me.StandardReproduce.AutoSize = True
        Me.StandardReproduce.Checked = True
        Me.HelpProvider1.SetHelpKeyword(Me.StandardReproduce, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.StandardReproduce, System.Windows.Forms.HelpNavigator.TopicId)
        Me.StandardReproduce.Location = New System.Drawing.Point(21, 89)
        Me.StandardReproduce.Name = "StandardReproduce"
        Me.HelpProvider1.SetShowHelp(Me.StandardReproduce, True)
        Me.StandardReproduce.Size = New System.Drawing.Size(171, 17)
        Me.StandardReproduce.TabIndex = 5
        Me.StandardReproduce.TabStop = True
        Me.StandardReproduce.Tag = "MenuItem"
        Me.StandardReproduce.Text = "Add sample covariance to total"
        Me.ToolTip1.SetToolTip(Me.StandardReproduce, resources.GetString("StandardReproduce.ToolTip"))
        Me.StandardReproduce.UseVisualStyleBackColor = True
        '
        'SubRepeatElimNegEigen
        '
        Me.SubRepeatElimNegEigen.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.SubRepeatElimNegEigen, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.SubRepeatElimNegEigen, System.Windows.Forms.HelpNavigator.TopicId)
        Me.SubRepeatElimNegEigen.Location = New System.Drawing.Point(21, 112)
        Me.SubRepeatElimNegEigen.Name = "SubRepeatElimNegEigen"
        Me.HelpProvider1.SetShowHelp(Me.SubRepeatElimNegEigen, True)
        Me.SubRepeatElimNegEigen.Size = New System.Drawing.Size(231, 17)
        Me.SubRepeatElimNegEigen.TabIndex = 4
        Me.SubRepeatElimNegEigen.Tag = "MenuItem"
        Me.SubRepeatElimNegEigen.Text = "Subtract repeatabiity from reproducibility first"
        Me.ToolTip1.SetToolTip(Me.SubRepeatElimNegEigen, resources.GetString("SubRepeatElimNegEigen.ToolTip"))
        Me.SubRepeatElimNegEigen.UseVisualStyleBackColor = True
        '
        'IncludeReproducibility
        '
        Me.IncludeReproducibility.AutoSize = True
        Me.IncludeReproducibility.Checked = True
        Me.IncludeReproducibility.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HelpProvider1.SetHelpKeyword(Me.IncludeReproducibility, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.IncludeReproducibility, System.Windows.Forms.HelpNavigator.TopicId)
        Me.IncludeReproducibility.Location = New System.Drawing.Point(6, 66)
        Me.IncludeReproducibility.Name = "IncludeReproducibility"
        Me.HelpProvider1.SetShowHelp(Me.IncludeReproducibility, True)
        Me.IncludeReproducibility.Size = New System.Drawing.Size(95, 17)
        Me.IncludeReproducibility.TabIndex = 2
        Me.IncludeReproducibility.Tag = "MenuItem"
        Me.IncludeReproducibility.Text = "Reproducibility"
        Me.ToolTip1.SetToolTip(Me.IncludeReproducibility, "Select the uncertainties to be included." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Red indicates that the selecti" & _
                "on is not consistent with the common choice selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for " & _
                "help.")
        Me.IncludeReproducibility.UseVisualStyleBackColor = True
        '
        'IncludeRepeatability
        '
        Me.IncludeRepeatability.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.IncludeRepeatability, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.IncludeRepeatability, System.Windows.Forms.HelpNavigator.TopicId)
        Me.IncludeRepeatability.Location = New System.Drawing.Point(6, 43)
        Me.IncludeRepeatability.Name = "IncludeRepeatability"
        Me.HelpProvider1.SetShowHelp(Me.IncludeRepeatability, True)
        Me.IncludeRepeatability.Size = New System.Drawing.Size(123, 17)
        Me.IncludeRepeatability.TabIndex = 1
        Me.IncludeRepeatability.Tag = "MenuItem"
        Me.IncludeRepeatability.Text = "Repeatability (within)"
        Me.ToolTip1.SetToolTip(Me.IncludeRepeatability, "Select the uncertainties to be included." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Red indicates that the selecti" & _
                "on is not consistent with the common choice selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for " & _
                "help.")
        Me.IncludeRepeatability.UseVisualStyleBackColor = True
        '
        'IncludeSystematic
        '
        Me.IncludeSystematic.AutoSize = True
        Me.IncludeSystematic.Checked = True
        Me.IncludeSystematic.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HelpProvider1.SetHelpKeyword(Me.IncludeSystematic, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.IncludeSystematic, System.Windows.Forms.HelpNavigator.TopicId)
        Me.IncludeSystematic.Location = New System.Drawing.Point(6, 20)
        Me.IncludeSystematic.Name = "IncludeSystematic"
        Me.HelpProvider1.SetShowHelp(Me.IncludeSystematic, True)
        Me.IncludeSystematic.Size = New System.Drawing.Size(175, 17)
        Me.IncludeSystematic.TabIndex = 0
        Me.IncludeSystematic.Tag = "MenuItem"
        Me.IncludeSystematic.Text = "Shared systematic uncertainties"
        Me.ToolTip1.SetToolTip(Me.IncludeSystematic, "Select the uncertainties to be included." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Red indicates that the selecti" & _
                "on is not consistent with the common choice selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for " & _
                "help.")
        Me.IncludeSystematic.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.FormMeanOfPowers)
        Me.GroupBox5.Controls.Add(Me.UncertInFirst)
        Me.GroupBox5.Controls.Add(Me.UncertInMean)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox5, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox5, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 71)
        Me.GroupBox5.Name = "GroupBox5"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox5, True)
        Me.GroupBox5.Size = New System.Drawing.Size(224, 91)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Mean"
        Me.ToolTip1.SetToolTip(Me.GroupBox5, resources.GetString("GroupBox5.ToolTip"))
        '
        'FormMeanOfPowers
        '
        Me.FormMeanOfPowers.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.FormMeanOfPowers, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.FormMeanOfPowers, System.Windows.Forms.HelpNavigator.TopicId)
        Me.FormMeanOfPowers.Location = New System.Drawing.Point(6, 66)
        Me.FormMeanOfPowers.Name = "FormMeanOfPowers"
        Me.HelpProvider1.SetShowHelp(Me.FormMeanOfPowers, True)
        Me.FormMeanOfPowers.Size = New System.Drawing.Size(85, 17)
        Me.FormMeanOfPowers.TabIndex = 2
        Me.FormMeanOfPowers.Tag = "MenuItem"
        Me.FormMeanOfPowers.Text = "Power mean"
        Me.ToolTip1.SetToolTip(Me.FormMeanOfPowers, resources.GetString("FormMeanOfPowers.ToolTip"))
        Me.FormMeanOfPowers.UseVisualStyleBackColor = True
        '
        'UncertInFirst
        '
        Me.UncertInFirst.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.UncertInFirst, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.UncertInFirst, System.Windows.Forms.HelpNavigator.TopicId)
        Me.UncertInFirst.Location = New System.Drawing.Point(6, 42)
        Me.UncertInFirst.Name = "UncertInFirst"
        Me.HelpProvider1.SetShowHelp(Me.UncertInFirst, True)
        Me.UncertInFirst.Size = New System.Drawing.Size(186, 17)
        Me.UncertInFirst.TabIndex = 1
        Me.UncertInFirst.Tag = "MenuItem"
        Me.UncertInFirst.Text = "Uncertainty in single measurement"
        Me.ToolTip1.SetToolTip(Me.UncertInFirst, resources.GetString("UncertInFirst.ToolTip"))
        Me.UncertInFirst.UseVisualStyleBackColor = True
        '
        'UncertInMean
        '
        Me.UncertInMean.AutoSize = True
        Me.UncertInMean.Checked = True
        Me.HelpProvider1.SetHelpKeyword(Me.UncertInMean, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.UncertInMean, System.Windows.Forms.HelpNavigator.TopicId)
        Me.UncertInMean.Location = New System.Drawing.Point(6, 19)
        Me.UncertInMean.Name = "UncertInMean"
        Me.HelpProvider1.SetShowHelp(Me.UncertInMean, True)
        Me.UncertInMean.Size = New System.Drawing.Size(119, 17)
        Me.UncertInMean.TabIndex = 0
        Me.UncertInMean.TabStop = True
        Me.UncertInMean.Tag = "MenuItem"
        Me.UncertInMean.Text = "Uncertainty in mean"
        Me.ToolTip1.SetToolTip(Me.UncertInMean, resources.GetString("UncertInMean.ToolTip"))
        Me.UncertInMean.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CommonSelections)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox3, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 19)
        Me.GroupBox3.Name = "GroupBox3"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(594, 46)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Common selections"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Select common settings from this pull-down menu." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The results of your c" & _
                "hoice will be reflected in the settings below." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'CommonSelections
        '
        Me.CommonSelections.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.CommonSelections, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.CommonSelections, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CommonSelections.Items.AddRange(New Object() {"Mean and uncertainty in mean of a large number of measurements", "Mean and uncertainty in mean of a small number of measurements", "Mean path loss and uncertainty"})
        Me.CommonSelections.Location = New System.Drawing.Point(6, 19)
        Me.CommonSelections.Name = "CommonSelections"
        Me.HelpProvider1.SetShowHelp(Me.CommonSelections, True)
        Me.CommonSelections.Size = New System.Drawing.Size(582, 21)
        Me.CommonSelections.TabIndex = 0
        Me.CommonSelections.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.CommonSelections, resources.GetString("CommonSelections.ToolTip"))
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.TextBox_AuxFreq1)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox8, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox8, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 97)
        Me.GroupBox8.Name = "GroupBox8"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox8, True)
        Me.GroupBox8.Size = New System.Drawing.Size(287, 42)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "First auxilary frequency (GHz)"
        Me.ToolTip1.SetToolTip(Me.GroupBox8, resources.GetString("GroupBox8.ToolTip"))
        '
        'TextBox_AuxFreq1
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TextBox_AuxFreq1, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.TextBox_AuxFreq1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TextBox_AuxFreq1.Location = New System.Drawing.Point(6, 17)
        Me.TextBox_AuxFreq1.Name = "TextBox_AuxFreq1"
        Me.HelpProvider1.SetShowHelp(Me.TextBox_AuxFreq1, True)
        Me.TextBox_AuxFreq1.Size = New System.Drawing.Size(275, 20)
        Me.TextBox_AuxFreq1.TabIndex = 0
        Me.TextBox_AuxFreq1.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.TextBox_AuxFreq1, resources.GetString("TextBox_AuxFreq1.ToolTip"))
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.TextBox_AuxFreq2)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox9, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox9, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox9.Location = New System.Drawing.Point(299, 97)
        Me.GroupBox9.Name = "GroupBox9"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox9, True)
        Me.GroupBox9.Size = New System.Drawing.Size(287, 42)
        Me.GroupBox9.TabIndex = 2
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Second auxilary frequency (GHz)"
        Me.ToolTip1.SetToolTip(Me.GroupBox9, resources.GetString("GroupBox9.ToolTip"))
        '
        'TextBox_AuxFreq2
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TextBox_AuxFreq2, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.TextBox_AuxFreq2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TextBox_AuxFreq2.Location = New System.Drawing.Point(6, 17)
        Me.TextBox_AuxFreq2.Name = "TextBox_AuxFreq2"
        Me.HelpProvider1.SetShowHelp(Me.TextBox_AuxFreq2, True)
        Me.TextBox_AuxFreq2.Size = New System.Drawing.Size(275, 20)
        Me.TextBox_AuxFreq2.TabIndex = 1
        Me.TextBox_AuxFreq2.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.TextBox_AuxFreq2, resources.GetString("TextBox_AuxFreq2.ToolTip"))
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.TextBox_MeasFreq)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox10, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox10, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox10.Location = New System.Drawing.Point(6, 321)
        Me.GroupBox10.Name = "GroupBox10"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox10, True)
        Me.GroupBox10.Size = New System.Drawing.Size(287, 42)
        Me.GroupBox10.TabIndex = 2
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Measurement frequency (GHz)"
        Me.ToolTip1.SetToolTip(Me.GroupBox10, "Frequency of the two sinusoids used in the measurement in GHz." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These t" & _
                "wo I and Q signals are applied on ports 1 and 2, and are used" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to correct for the" & _
                " time-base distortion." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'TextBox_MeasFreq
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TextBox_MeasFreq, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.TextBox_MeasFreq, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TextBox_MeasFreq.Location = New System.Drawing.Point(6, 17)
        Me.TextBox_MeasFreq.Name = "TextBox_MeasFreq"
        Me.HelpProvider1.SetShowHelp(Me.TextBox_MeasFreq, True)
        Me.TextBox_MeasFreq.Size = New System.Drawing.Size(275, 20)
        Me.TextBox_MeasFreq.TabIndex = 0
        Me.TextBox_MeasFreq.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.TextBox_MeasFreq, "Frequency of the two sinusoids used in the measurement in GHz." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These t" & _
                "wo I and Q signals are applied on ports 1 and 2, and are used" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to correct for the" & _
                " time-base distortion." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.ComboBox_MeasCol)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox11, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox11, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox11.Location = New System.Drawing.Point(299, 321)
        Me.GroupBox11.Name = "GroupBox11"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox11, True)
        Me.GroupBox11.Size = New System.Drawing.Size(287, 42)
        Me.GroupBox11.TabIndex = 3
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Waveform channel"
        Me.ToolTip1.SetToolTip(Me.GroupBox11, "Column 1 contains the times, column 2 and 3 the I and Q signals on channel 1 and " & _
                "2," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and this channel took the waveform voltage data to be averag" & _
                "ed and corrected." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'ComboBox_MeasCol
        '
        Me.ComboBox_MeasCol.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ComboBox_MeasCol, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.ComboBox_MeasCol, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ComboBox_MeasCol.Items.AddRange(New Object() {"Channel 1", "Channel 2", "Channel 3", "Channel 4"})
        Me.ComboBox_MeasCol.Location = New System.Drawing.Point(6, 17)
        Me.ComboBox_MeasCol.Name = "ComboBox_MeasCol"
        Me.HelpProvider1.SetShowHelp(Me.ComboBox_MeasCol, True)
        Me.ComboBox_MeasCol.Size = New System.Drawing.Size(275, 21)
        Me.ComboBox_MeasCol.TabIndex = 0
        Me.ComboBox_MeasCol.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ComboBox_MeasCol, "Column 1 contains the times, column 2 and 3 the I and Q signals on channel 1 and " & _
                "2," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and this channel took the waveform voltage data to be averag" & _
                "ed and corrected." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'CheckBox_ModulatedSignalCorrection
        '
        Me.CheckBox_ModulatedSignalCorrection.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.CheckBox_ModulatedSignalCorrection, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.CheckBox_ModulatedSignalCorrection, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CheckBox_ModulatedSignalCorrection.Location = New System.Drawing.Point(6, 6)
        Me.CheckBox_ModulatedSignalCorrection.Name = "CheckBox_ModulatedSignalCorrection"
        Me.HelpProvider1.SetShowHelp(Me.CheckBox_ModulatedSignalCorrection, True)
        Me.CheckBox_ModulatedSignalCorrection.Size = New System.Drawing.Size(176, 17)
        Me.CheckBox_ModulatedSignalCorrection.TabIndex = 0
        Me.CheckBox_ModulatedSignalCorrection.Tag = "MenuItem"
        Me.CheckBox_ModulatedSignalCorrection.Text = "Modulated-signal drift correction"
        Me.ToolTip1.SetToolTip(Me.CheckBox_ModulatedSignalCorrection, resources.GetString("CheckBox_ModulatedSignalCorrection.ToolTip"))
        Me.CheckBox_ModulatedSignalCorrection.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox9)
        Me.GroupBox4.Controls.Add(Me.GroupBox8)
        Me.GroupBox4.Controls.Add(Me.Panel_AuxFreq)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox4, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox4, True)
        Me.GroupBox4.Size = New System.Drawing.Size(592, 149)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Measurements at auxilary frequencies (optional)"
        Me.ToolTip1.SetToolTip(Me.GroupBox4, "Press F1 for help.")
        '
        'Panel_AuxFreq
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_AuxFreq, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_AuxFreq, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel_AuxFreq.Location = New System.Drawing.Point(6, 19)
        Me.Panel_AuxFreq.Name = "Panel_AuxFreq"
        Me.HelpProvider1.SetShowHelp(Me.Panel_AuxFreq, True)
        Me.Panel_AuxFreq.Size = New System.Drawing.Size(580, 72)
        Me.Panel_AuxFreq.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.Panel_AuxFreq, "Press F1 for help.")
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.GroupBox11)
        Me.GroupBox7.Controls.Add(Me.GroupBox10)
        Me.GroupBox7.Controls.Add(Me.Panel_ScopeMeasurements)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox7, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox7, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 161)
        Me.GroupBox7.Name = "GroupBox7"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox7, True)
        Me.GroupBox7.Size = New System.Drawing.Size(592, 369)
        Me.GroupBox7.TabIndex = 6
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Oscilloscope measurements"
        Me.ToolTip1.SetToolTip(Me.GroupBox7, "Press F1 for help.")
        '
        'Panel_ScopeMeasurements
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_ScopeMeasurements, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_ScopeMeasurements, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel_ScopeMeasurements.Location = New System.Drawing.Point(6, 18)
        Me.Panel_ScopeMeasurements.Name = "Panel_ScopeMeasurements"
        Me.HelpProvider1.SetShowHelp(Me.Panel_ScopeMeasurements, True)
        Me.Panel_ScopeMeasurements.Size = New System.Drawing.Size(580, 289)
        Me.Panel_ScopeMeasurements.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.Panel_ScopeMeasurements, "Press F1 for help.")
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(620, 569)
        Me.TabControl1.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.TabControl1, "Press F1 for help.")
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(612, 543)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Time base correction"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox12)
        Me.TabPage2.Controls.Add(Me.CheckBox_ModulatedSignalCorrection)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(612, 543)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Drift correction"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox12, "55")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox12, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 33)
        Me.GroupBox12.Name = "GroupBox12"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox12, True)
        Me.GroupBox12.Size = New System.Drawing.Size(600, 504)
        Me.GroupBox12.TabIndex = 1
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Modulated-signal drift correction setup"
        Me.ToolTip1.SetToolTip(Me.GroupBox12, "Press F1 for help.")
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(612, 543)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Averaging"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TBC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(646, 632)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.HelpProvider1.SetHelpKeyword(Me, "55")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(662, 670)
        Me.Name = "TBC"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Time-Base Correction"
        Me.ToolTip1.SetToolTip(Me, "Time base correction" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.GroupBox2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalculateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents UpperGaussianLimitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpperGaussianLimit As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LowerGaussianLimitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LowerGaussianLimit As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SelectResultsDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultsDirectory As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SelectResultsNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultsName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NumberOfMonteCarloSimulationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberMonteCarloSimulations As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CommonSelections As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents UncertInFirst As System.Windows.Forms.RadioButton
    Friend WithEvents UncertInMean As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents IncludeSystematic As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeRepeatability As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents IncludeReproducibility As System.Windows.Forms.CheckBox
    Friend WithEvents FormMeanOfPowers As System.Windows.Forms.CheckBox
    Friend WithEvents SubRepeatElimNegEigen As System.Windows.Forms.RadioButton
    Friend WithEvents StandardReproduce As System.Windows.Forms.RadioButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel_AuxFreq As System.Windows.Forms.Panel
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel_ScopeMeasurements As System.Windows.Forms.Panel
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_AuxFreq2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_AuxFreq1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_MeasFreq As System.Windows.Forms.TextBox
    Friend WithEvents VoltageToJitterRatioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VoltageToJitterRatio As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ComboBox_MeasCol As System.Windows.Forms.ComboBox
    Friend WithEvents NumberOfHarmonicsUsedToFitSinusoidsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberOfHarmonics As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents InterpolationTimeGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartTimensToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartTime As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TimeIntervalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimeStep As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StopTimensToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberOfTimeGridPoints As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox_ModulatedSignalCorrection As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents NumberOfPointsPerProcessingBlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberPointsPerBlock As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents NumberOfDriftcorrectionIterationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberDriftCorrectionIterations As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents Binary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
