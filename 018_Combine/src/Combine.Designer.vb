<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Combine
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Combine))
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
        Me.CheckSignificanceBetween = New System.Windows.Forms.ToolStripMenuItem()
        Me.Binary = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberMonteCarloSimulations = New System.Windows.Forms.ToolStripTextBox()
        Me.UpperGaussianLimitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpperGaussianLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.LowerGaussianLimitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LowerGaussianLimit = New System.Windows.Forms.ToolStripTextBox()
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
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.SubstitueIdealForMean = New System.Windows.Forms.CheckBox()
        Me.FormMeanOfPowers = New System.Windows.Forms.CheckBox()
        Me.UncertInFirst = New System.Windows.Forms.RadioButton()
        Me.UncertInMean = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 200)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(508, 300)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Measurements to be combined"
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "Press F1 for help.")
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.Panel1, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel1.Location = New System.Drawing.Point(2, 15)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.HelpProvider1.SetShowHelp(Me.Panel1, True)
        Me.Panel1.Size = New System.Drawing.Size(504, 283)
        Me.Panel1.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 568)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(519, 22)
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
        Me.MenuStrip1.Size = New System.Drawing.Size(519, 24)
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
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectResultsDirectoryToolStripMenuItem, Me.SelectResultsNameToolStripMenuItem, Me.CheckSignificanceBetween, Me.Binary, Me.ToolStripSeparator3, Me.NumberOfMonteCarloSimulationsToolStripMenuItem, Me.UpperGaussianLimitToolStripMenuItem, Me.LowerGaussianLimitToolStripMenuItem, Me.ToolStripSeparator2, Me.CalculateToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.ToolsToolStripMenuItem.Text = "&Run"
        '
        'SelectResultsDirectoryToolStripMenuItem
        '
        Me.SelectResultsDirectoryToolStripMenuItem.CheckOnClick = True
        Me.SelectResultsDirectoryToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResultsDirectory})
        Me.SelectResultsDirectoryToolStripMenuItem.Name = "SelectResultsDirectoryToolStripMenuItem"
        Me.SelectResultsDirectoryToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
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
        Me.SelectResultsNameToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.SelectResultsNameToolStripMenuItem.Text = "Select results name"
        '
        'ResultsName
        '
        Me.ResultsName.Name = "ResultsName"
        Me.ResultsName.Size = New System.Drawing.Size(100, 23)
        Me.ResultsName.Tag = "MenuItem"
        '
        'CheckSignificanceBetween
        '
        Me.CheckSignificanceBetween.CheckOnClick = True
        Me.CheckSignificanceBetween.Name = "CheckSignificanceBetween"
        Me.CheckSignificanceBetween.Size = New System.Drawing.Size(333, 22)
        Me.CheckSignificanceBetween.Tag = "MenuItem"
        Me.CheckSignificanceBetween.Text = "Check significance of between error mechanisms"
        Me.CheckSignificanceBetween.ToolTipText = "Check to see if the between error mechanims are significant." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If the" & _
            "y are not, let the user know and suggest pooling of all of the measurements."
        '
        'Binary
        '
        Me.Binary.CheckOnClick = True
        Me.Binary.Name = "Binary"
        Me.Binary.Size = New System.Drawing.Size(333, 22)
        Me.Binary.Tag = "MenuItem"
        Me.Binary.Text = "Save output files in binary format"
        Me.Binary.ToolTipText = "Files are saved in a binary format when checked." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The keyword ""_binary"" is appe" & _
            "nded to the file extension." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Binary format files are faster to read, but are not " & _
            "saved in archive files."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(330, 6)
        '
        'NumberOfMonteCarloSimulationsToolStripMenuItem
        '
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberMonteCarloSimulations})
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.Name = "NumberOfMonteCarloSimulationsToolStripMenuItem"
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.Text = "Number of Monte-Carlo simulations"
        Me.NumberOfMonteCarloSimulationsToolStripMenuItem.ToolTipText = "Select the number of Monte-Carlo simulations to generate." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only applies if the number" & _
            " of Monte-Carlo simulations is not set by input measurements." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'NumberMonteCarloSimulations
        '
        Me.NumberMonteCarloSimulations.Name = "NumberMonteCarloSimulations"
        Me.NumberMonteCarloSimulations.Size = New System.Drawing.Size(100, 23)
        Me.NumberMonteCarloSimulations.Tag = "MenuItem"
        Me.NumberMonteCarloSimulations.Text = "1000"
        Me.NumberMonteCarloSimulations.ToolTipText = "Select the number of Monte-Carlo simulations to generate." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only applies if the number" & _
            " of Monte-Carlo simulations is not set by input measurements."
        '
        'UpperGaussianLimitToolStripMenuItem
        '
        Me.UpperGaussianLimitToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpperGaussianLimit})
        Me.UpperGaussianLimitToolStripMenuItem.Name = "UpperGaussianLimitToolStripMenuItem"
        Me.UpperGaussianLimitToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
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
        Me.LowerGaussianLimitToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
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
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(330, 6)
        '
        'CalculateToolStripMenuItem
        '
        Me.CalculateToolStripMenuItem.Name = "CalculateToolStripMenuItem"
        Me.CalculateToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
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
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(508, 168)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "Press F1 for help.")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.SubstitueIdealForMean)
        Me.GroupBox5.Controls.Add(Me.FormMeanOfPowers)
        Me.GroupBox5.Controls.Add(Me.UncertInFirst)
        Me.GroupBox5.Controls.Add(Me.UncertInMean)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox5, "31")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox5, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 19)
        Me.GroupBox5.Name = "GroupBox5"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox5, True)
        Me.GroupBox5.Size = New System.Drawing.Size(496, 139)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Mean"
        Me.ToolTip1.SetToolTip(Me.GroupBox5, resources.GetString("GroupBox5.ToolTip"))
        '
        'SubstitueIdealForMean
        '
        Me.SubstitueIdealForMean.AutoSize = True
        Me.SubstitueIdealForMean.Location = New System.Drawing.Point(6, 90)
        Me.SubstitueIdealForMean.Name = "SubstitueIdealForMean"
        Me.SubstitueIdealForMean.Size = New System.Drawing.Size(176, 30)
        Me.SubstitueIdealForMean.TabIndex = 6
        Me.SubstitueIdealForMean.Tag = "MenuItemNew"
        Me.SubstitueIdealForMean.Text = "Substitute ideal value for mean" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of measurements in calculations"
        Me.SubstitueIdealForMean.UseVisualStyleBackColor = True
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
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'Panel3
        '
        Me.Panel3.Location = New System.Drawing.Point(12, 505)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(497, 60)
        Me.Panel3.TabIndex = 37
        '
        'Combine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 590)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox2)
        Me.HelpProvider1.SetHelpKeyword(Me, "31")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(535, 628)
        Me.Name = "Combine"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Combine"
        Me.GroupBox2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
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
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents UncertInFirst As System.Windows.Forms.RadioButton
    Friend WithEvents UncertInMean As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FormMeanOfPowers As System.Windows.Forms.CheckBox
    Friend WithEvents Binary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents SubstitueIdealForMean As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents CheckSignificanceBetween As System.Windows.Forms.ToolStripMenuItem

End Class
