Partial Class PostProcessor
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PostProcessor))
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ModelDescription = New System.Windows.Forms.TextBox()
        Me.ModelType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ModelGroup = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ModelOrigin = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ModelName = New System.Windows.Forms.TextBox()
        Me.UserTextInputLabel = New System.Windows.Forms.Label()
        Me.UserTextInput = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.getAllMultipleMeasurementsAtOnceCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.MultipleMeasurements = New System.Windows.Forms.GroupBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalculateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectResultsDirectory = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultsDirectory = New System.Windows.Forms.ToolStripTextBox()
        Me.SavemeasFilesInSubdirectories = New System.Windows.Forms.ToolStripMenuItem()
        Me.Binary = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.SupressSensitivityAnalysis = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberMonteCarloSimulations = New System.Windows.Forms.ToolStripTextBox()
        Me.DoNotRecalculateExistingResultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.FrequenciesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.StopGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.StepGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StepFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.SetTimesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartTime = New System.Windows.Forms.ToolStripTextBox()
        Me.StopnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopTime = New System.Windows.Forms.ToolStripTextBox()
        Me.StepnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StepTime = New System.Windows.Forms.ToolStripTextBox()
        Me.InterpolationMethodToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MagnitudePhaseInterpolationMethod = New System.Windows.Forms.ToolStripComboBox()
        Me.SetEpsEffEstimateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RealPartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EpsEffR = New System.Windows.Forms.ToolStripTextBox()
        Me.ImagPartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EpsEffI = New System.Windows.Forms.ToolStripTextBox()
        Me.CloseCalculators = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunCalculationsInParallel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CalibrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewErrorListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MatLabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectMatLabPostProcessorToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OneMultipleinputItemAtATimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllMultipleinputItemsAtOnceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToInputListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateMatLabTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunMatLabPostProcessor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.CurrentMatLabVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBox2 = New System.Windows.Forms.ToolStripTextBox()
        Me.MatLabHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResidualsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExperimentNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExperimentName = New System.Windows.Forms.ToolStripTextBox()
        Me.GaussianLimitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GaussianLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.ConvergenceCriteriaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GradientStoppingConditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GradientStoppingCondition = New System.Windows.Forms.ToolStripTextBox()
        Me.NormStoppingConditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NormStoppingCondition = New System.Windows.Forms.ToolStripTextBox()
        Me.DeltaXStoppingConditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaxStoppingCondition = New System.Windows.Forms.ToolStripTextBox()
        Me.MaximumNumberOfIterationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.maxits = New System.Windows.Forms.ToolStripTextBox()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Process1 = New System.Diagnostics.Process()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErrorReportTextBox = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog()
        Me.EstimateUncertaintyFromResiduals = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 647)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(884, 22)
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
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'ModelDescription
        '
        Me.ModelDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpProvider1.SetHelpKeyword(Me.ModelDescription, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.ModelDescription, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ModelDescription.Location = New System.Drawing.Point(5, 18)
        Me.ModelDescription.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelDescription.Multiline = True
        Me.ModelDescription.Name = "ModelDescription"
        Me.ModelDescription.ReadOnly = True
        Me.ModelDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.HelpProvider1.SetShowHelp(Me.ModelDescription, True)
        Me.ModelDescription.Size = New System.Drawing.Size(860, 60)
        Me.ModelDescription.TabIndex = 0
        Me.ModelDescription.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelDescription, "Description of the model" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'ModelType
        '
        Me.ModelType.FormattingEnabled = True
        Me.ModelType.Items.AddRange(New Object() {"Selection 1", "Selection 2", "Selection 3"})
        Me.ModelType.Location = New System.Drawing.Point(65, 44)
        Me.ModelType.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelType.Name = "ModelType"
        Me.ModelType.Size = New System.Drawing.Size(800, 21)
        Me.ModelType.TabIndex = 21
        Me.ModelType.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelType, "The group that authored the model.")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 47)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Selection"
        Me.ToolTip1.SetToolTip(Me.Label3, "Select the specific model here" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'ModelGroup
        '
        Me.ModelGroup.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ModelGroup, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.ModelGroup, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ModelGroup.Location = New System.Drawing.Point(65, 17)
        Me.ModelGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelGroup.Name = "ModelGroup"
        Me.HelpProvider1.SetShowHelp(Me.ModelGroup, True)
        Me.ModelGroup.Size = New System.Drawing.Size(800, 21)
        Me.ModelGroup.TabIndex = 20
        Me.ModelGroup.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelGroup, "The general category of model." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 20)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Category"
        Me.ToolTip1.SetToolTip(Me.Label2, "The general category of model." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'ModelOrigin
        '
        Me.ModelOrigin.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ModelOrigin, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.ModelOrigin, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ModelOrigin.Items.AddRange(New Object() {"Selection 1", "Selection 2", "Selection 3"})
        Me.ModelOrigin.Location = New System.Drawing.Point(65, 41)
        Me.ModelOrigin.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelOrigin.Name = "ModelOrigin"
        Me.HelpProvider1.SetShowHelp(Me.ModelOrigin, True)
        Me.ModelOrigin.Size = New System.Drawing.Size(800, 21)
        Me.ModelOrigin.TabIndex = 22
        Me.ModelOrigin.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelOrigin, "The group that authored the model." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.ModelOrigin.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 44)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Origin"
        Me.ToolTip1.SetToolTip(Me.Label1, "The group that authored the model." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.Label1.Visible = False
        '
        'ModelName
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ModelName, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.ModelName, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ModelName.Location = New System.Drawing.Point(64, 69)
        Me.ModelName.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelName.Name = "ModelName"
        Me.HelpProvider1.SetShowHelp(Me.ModelName, True)
        Me.ModelName.Size = New System.Drawing.Size(800, 20)
        Me.ModelName.TabIndex = 19
        Me.ModelName.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelName, "The name of this process module." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'UserTextInputLabel
        '
        Me.UserTextInputLabel.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.UserTextInputLabel, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.UserTextInputLabel, System.Windows.Forms.HelpNavigator.TopicId)
        Me.UserTextInputLabel.Location = New System.Drawing.Point(4, 324)
        Me.UserTextInputLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.UserTextInputLabel.Name = "UserTextInputLabel"
        Me.HelpProvider1.SetShowHelp(Me.UserTextInputLabel, True)
        Me.UserTextInputLabel.Size = New System.Drawing.Size(75, 13)
        Me.UserTextInputLabel.TabIndex = 22
        Me.UserTextInputLabel.Tag = "MenuItem"
        Me.UserTextInputLabel.Text = "User text input"
        Me.ToolTip1.SetToolTip(Me.UserTextInputLabel, "Input text required by the post processor here")
        '
        'UserTextInput
        '
        Me.HelpProvider1.SetHelpKeyword(Me.UserTextInput, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.UserTextInput, System.Windows.Forms.HelpNavigator.TopicId)
        Me.UserTextInput.Location = New System.Drawing.Point(154, 321)
        Me.UserTextInput.Margin = New System.Windows.Forms.Padding(2)
        Me.UserTextInput.Name = "UserTextInput"
        Me.HelpProvider1.SetShowHelp(Me.UserTextInput, True)
        Me.UserTextInput.Size = New System.Drawing.Size(709, 20)
        Me.UserTextInput.TabIndex = 23
        Me.UserTextInput.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.UserTextInput, "Input text required by the post processor here")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.DescriptionTextBox)
        Me.GroupBox3.Controls.Add(Me.getAllMultipleMeasurementsAtOnceCheckBox)
        Me.GroupBox3.Controls.Add(Me.ModelDescription)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox3, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 474)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(5)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(870, 142)
        Me.GroupBox3.TabIndex = 23
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Description"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Press F1 for help.")
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DescriptionTextBox.Location = New System.Drawing.Point(5, 72)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DescriptionTextBox.Size = New System.Drawing.Size(860, 65)
        Me.DescriptionTextBox.TabIndex = 2
        Me.DescriptionTextBox.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.DescriptionTextBox, "Insert notes on how you have used this post processor here.")
        '
        'getAllMultipleMeasurementsAtOnceCheckBox
        '
        Me.getAllMultipleMeasurementsAtOnceCheckBox.AutoSize = True
        Me.getAllMultipleMeasurementsAtOnceCheckBox.Location = New System.Drawing.Point(622, 148)
        Me.getAllMultipleMeasurementsAtOnceCheckBox.Name = "getAllMultipleMeasurementsAtOnceCheckBox"
        Me.getAllMultipleMeasurementsAtOnceCheckBox.Size = New System.Drawing.Size(193, 17)
        Me.getAllMultipleMeasurementsAtOnceCheckBox.TabIndex = 1
        Me.getAllMultipleMeasurementsAtOnceCheckBox.Tag = "MenuItem"
        Me.getAllMultipleMeasurementsAtOnceCheckBox.Text = "getAllMultipleMeasurementsAtOnce"
        Me.getAllMultipleMeasurementsAtOnceCheckBox.UseVisualStyleBackColor = True
        Me.getAllMultipleMeasurementsAtOnceCheckBox.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ModelOrigin)
        Me.GroupBox2.Controls.Add(Me.ModelType)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.ModelName)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.ModelGroup)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 7)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(867, 100)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Post-Processor Selection"
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "Press F1 for help.")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 72)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Name"
        Me.ToolTip1.SetToolTip(Me.Label4, "Press F1 for help.")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.MultipleMeasurements)
        Me.GroupBox1.Controls.Add(Me.UserTextInput)
        Me.GroupBox1.Controls.Add(Me.UserTextInputLabel)
        Me.GroupBox1.Controls.Add(Me.ComboBox3)
        Me.GroupBox1.Controls.Add(Me.ComboBox2)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.Panel4)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 113)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(867, 349)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Post-Processor Inputs"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "Press F1 for help.")
        '
        'MultipleMeasurements
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MultipleMeasurements, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.MultipleMeasurements, System.Windows.Forms.HelpNavigator.TopicId)
        Me.MultipleMeasurements.Location = New System.Drawing.Point(4, 173)
        Me.MultipleMeasurements.Margin = New System.Windows.Forms.Padding(2)
        Me.MultipleMeasurements.Name = "MultipleMeasurements"
        Me.MultipleMeasurements.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.MultipleMeasurements, True)
        Me.MultipleMeasurements.Size = New System.Drawing.Size(859, 119)
        Me.MultipleMeasurements.TabIndex = 24
        Me.MultipleMeasurements.TabStop = False
        Me.MultipleMeasurements.Tag = "MenuItem"
        Me.MultipleMeasurements.Text = "Multiple Measurements"
        Me.ToolTip1.SetToolTip(Me.MultipleMeasurements, "Press F1 for help.")
        '
        'ComboBox3
        '
        Me.ComboBox3.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ComboBox3, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.ComboBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ComboBox3.Location = New System.Drawing.Point(580, 296)
        Me.ComboBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox3.Name = "ComboBox3"
        Me.HelpProvider1.SetShowHelp(Me.ComboBox3, True)
        Me.ComboBox3.Size = New System.Drawing.Size(280, 21)
        Me.ComboBox3.TabIndex = 21
        Me.ComboBox3.Tag = "MenuItem"
        Me.ComboBox3.Visible = False
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ComboBox2, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.ComboBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ComboBox2.Location = New System.Drawing.Point(292, 296)
        Me.ComboBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox2.Name = "ComboBox2"
        Me.HelpProvider1.SetShowHelp(Me.ComboBox2, True)
        Me.ComboBox2.Size = New System.Drawing.Size(284, 21)
        Me.ComboBox2.TabIndex = 20
        Me.ComboBox2.Tag = "MenuItem"
        Me.ComboBox2.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ComboBox1, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.ComboBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ComboBox1.Location = New System.Drawing.Point(4, 296)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox1.Name = "ComboBox1"
        Me.HelpProvider1.SetShowHelp(Me.ComboBox1, True)
        Me.ComboBox1.Size = New System.Drawing.Size(284, 21)
        Me.ComboBox1.TabIndex = 19
        Me.ComboBox1.Tag = "MenuItem"
        Me.ComboBox1.Visible = False
        '
        'Panel4
        '
        Me.HelpProvider1.SetHelpKeyword(Me.Panel4, "11")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel4.Location = New System.Drawing.Point(4, 17)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.HelpProvider1.SetShowHelp(Me.Panel4, True)
        Me.Panel4.Size = New System.Drawing.Size(859, 153)
        Me.Panel4.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.Panel4, "Press F1 for help.")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.CalculateToolStripMenuItem, Me.MatLabToolStripMenuItem, Me.ResidualsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(884, 24)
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
        'CalculateToolStripMenuItem
        '
        Me.CalculateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectResultsDirectory, Me.SavemeasFilesInSubdirectories, Me.Binary, Me.ToolStripSeparator6, Me.SupressSensitivityAnalysis, Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem, Me.DoNotRecalculateExistingResultsToolStripMenuItem, Me.ToolStripSeparator7, Me.FrequenciesToolStripMenuItem, Me.SetTimesToolStripMenuItem, Me.InterpolationMethodToolStripMenuItem, Me.SetEpsEffEstimateToolStripMenuItem, Me.CloseCalculators, Me.RunCalculationsInParallel, Me.ToolStripSeparator2, Me.CalibrateToolStripMenuItem, Me.ViewErrorListToolStripMenuItem})
        Me.CalculateToolStripMenuItem.Name = "CalculateToolStripMenuItem"
        Me.CalculateToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.CalculateToolStripMenuItem.Text = "&Run"
        '
        'SelectResultsDirectory
        '
        Me.SelectResultsDirectory.CheckOnClick = True
        Me.SelectResultsDirectory.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResultsDirectory})
        Me.SelectResultsDirectory.Name = "SelectResultsDirectory"
        Me.SelectResultsDirectory.Size = New System.Drawing.Size(299, 22)
        Me.SelectResultsDirectory.Tag = "MenuItem"
        Me.SelectResultsDirectory.Text = "Override default results directory"
        Me.SelectResultsDirectory.ToolTipText = "Click to select result directory"
        '
        'ResultsDirectory
        '
        Me.ResultsDirectory.Name = "ResultsDirectory"
        Me.ResultsDirectory.Size = New System.Drawing.Size(600, 23)
        Me.ResultsDirectory.Tag = "MenuItem"
        '
        'SavemeasFilesInSubdirectories
        '
        Me.SavemeasFilesInSubdirectories.Checked = True
        Me.SavemeasFilesInSubdirectories.CheckOnClick = True
        Me.SavemeasFilesInSubdirectories.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SavemeasFilesInSubdirectories.Name = "SavemeasFilesInSubdirectories"
        Me.SavemeasFilesInSubdirectories.Size = New System.Drawing.Size(299, 22)
        Me.SavemeasFilesInSubdirectories.Tag = "MenuItem"
        Me.SavemeasFilesInSubdirectories.Text = "Save .meas files in subdirectories"
        Me.SavemeasFilesInSubdirectories.ToolTipText = resources.GetString("SavemeasFilesInSubdirectories.ToolTipText")
        '
        'Binary
        '
        Me.Binary.CheckOnClick = True
        Me.Binary.Name = "Binary"
        Me.Binary.Size = New System.Drawing.Size(299, 22)
        Me.Binary.Tag = "MenuItem"
        Me.Binary.Text = "Save output files in binary format"
        Me.Binary.ToolTipText = "Files are saved in a binary format when checked." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The keyword ""_bina" & _
    "ry"" is appended to the file extension." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Binary format files" & _
    " are faster to read, but are not saved in archive files." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(296, 6)
        '
        'SupressSensitivityAnalysis
        '
        Me.SupressSensitivityAnalysis.CheckOnClick = True
        Me.SupressSensitivityAnalysis.Name = "SupressSensitivityAnalysis"
        Me.SupressSensitivityAnalysis.Size = New System.Drawing.Size(299, 22)
        Me.SupressSensitivityAnalysis.Tag = "MenuItem"
        Me.SupressSensitivityAnalysis.Text = "Supress sensitivity analysis"
        Me.SupressSensitivityAnalysis.ToolTipText = "Check this box to supress the sensitivity analysis."
        '
        'SelectNumberOfMonteCarloSimulationsToolStripMenuItem
        '
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberMonteCarloSimulations})
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.Name = "SelectNumberOfMonteCarloSimulationsToolStripMenuItem"
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.Text = "Select number of Monte-Carlo simulations"
        '
        'NumberMonteCarloSimulations
        '
        Me.NumberMonteCarloSimulations.Name = "NumberMonteCarloSimulations"
        Me.NumberMonteCarloSimulations.Size = New System.Drawing.Size(100, 23)
        Me.NumberMonteCarloSimulations.Tag = "MenuItem"
        Me.NumberMonteCarloSimulations.Text = "1000"
        Me.NumberMonteCarloSimulations.ToolTipText = "Select the number of Monte-Carlo simulations"
        '
        'DoNotRecalculateExistingResultsToolStripMenuItem
        '
        Me.DoNotRecalculateExistingResultsToolStripMenuItem.CheckOnClick = True
        Me.DoNotRecalculateExistingResultsToolStripMenuItem.Name = "DoNotRecalculateExistingResultsToolStripMenuItem"
        Me.DoNotRecalculateExistingResultsToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.DoNotRecalculateExistingResultsToolStripMenuItem.Tag = "MenuItem"
        Me.DoNotRecalculateExistingResultsToolStripMenuItem.Text = "Skip recalculating existing results"
        Me.DoNotRecalculateExistingResultsToolStripMenuItem.ToolTipText = resources.GetString("DoNotRecalculateExistingResultsToolStripMenuItem.ToolTipText")
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(296, 6)
        '
        'FrequenciesToolStripMenuItem
        '
        Me.FrequenciesToolStripMenuItem.CheckOnClick = True
        Me.FrequenciesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartGHzToolStripMenuItem, Me.StopGHzToolStripMenuItem, Me.StepGHzToolStripMenuItem})
        Me.FrequenciesToolStripMenuItem.Name = "FrequenciesToolStripMenuItem"
        Me.FrequenciesToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.FrequenciesToolStripMenuItem.Tag = "MenuItem"
        Me.FrequenciesToolStripMenuItem.Text = "Set input frequencies (or times)"
        Me.FrequenciesToolStripMenuItem.ToolTipText = "Check this box to override the target frequency or time grid used to interpolate " & _
    "inputs by the post-processor."
        '
        'StartGHzToolStripMenuItem
        '
        Me.StartGHzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartFrequency})
        Me.StartGHzToolStripMenuItem.Name = "StartGHzToolStripMenuItem"
        Me.StartGHzToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.StartGHzToolStripMenuItem.Text = "Start frequency (GHz) or time (ns)"
        Me.StartGHzToolStripMenuItem.ToolTipText = "The optional target frequency or time grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking the 'Set" & _
    " input frequencies (or times)' menu item."
        '
        'StartFrequency
        '
        Me.StartFrequency.Name = "StartFrequency"
        Me.StartFrequency.Size = New System.Drawing.Size(100, 23)
        Me.StartFrequency.Tag = "MenuItem"
        Me.StartFrequency.Text = "1"
        Me.StartFrequency.ToolTipText = "Set the start, stop, and step frequencies before plotting results"
        '
        'StopGHzToolStripMenuItem
        '
        Me.StopGHzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StopFrequency})
        Me.StopGHzToolStripMenuItem.Name = "StopGHzToolStripMenuItem"
        Me.StopGHzToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.StopGHzToolStripMenuItem.Text = "Stop frequency (GHz) or time (ns)"
        Me.StopGHzToolStripMenuItem.ToolTipText = "The optional target frequency or time grid used to interpolate inputs by the post" & _
    "-processor."
        '
        'StopFrequency
        '
        Me.StopFrequency.Name = "StopFrequency"
        Me.StopFrequency.Size = New System.Drawing.Size(100, 23)
        Me.StopFrequency.Tag = "MenuItem"
        Me.StopFrequency.Text = "50"
        Me.StopFrequency.ToolTipText = "Set the start, stop, and step frequencies before plotting results"
        '
        'StepGHzToolStripMenuItem
        '
        Me.StepGHzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StepFrequency})
        Me.StepGHzToolStripMenuItem.Name = "StepGHzToolStripMenuItem"
        Me.StepGHzToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.StepGHzToolStripMenuItem.Text = "Step frequency (GHz) or time (ns)"
        Me.StepGHzToolStripMenuItem.ToolTipText = "The optional target frequency or time grid used to interpolate inputs by the post" & _
    "-processor."
        '
        'StepFrequency
        '
        Me.StepFrequency.Name = "StepFrequency"
        Me.StepFrequency.Size = New System.Drawing.Size(100, 23)
        Me.StepFrequency.Tag = "MenuItem"
        Me.StepFrequency.Text = "1"
        Me.StepFrequency.ToolTipText = "The optional target frequency or time grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking the 'Set" & _
    " input frequencies (or times)' menu item."
        '
        'SetTimesToolStripMenuItem
        '
        Me.SetTimesToolStripMenuItem.CheckOnClick = True
        Me.SetTimesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartnsToolStripMenuItem, Me.StopnsToolStripMenuItem, Me.StepnsToolStripMenuItem})
        Me.SetTimesToolStripMenuItem.Name = "SetTimesToolStripMenuItem"
        Me.SetTimesToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.SetTimesToolStripMenuItem.Tag = "MenuItem"
        Me.SetTimesToolStripMenuItem.Text = "Set output times (or frequencies)"
        Me.SetTimesToolStripMenuItem.ToolTipText = "The optional target time or frequency grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking this menu " & _
    "item."
        '
        'StartnsToolStripMenuItem
        '
        Me.StartnsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartTime})
        Me.StartnsToolStripMenuItem.Name = "StartnsToolStripMenuItem"
        Me.StartnsToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.StartnsToolStripMenuItem.Text = "Start time (ns) or frequency (GHz)"
        Me.StartnsToolStripMenuItem.ToolTipText = "The optional target time or frequency grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking the 'Set" & _
    " output times (or frequencies)' menu item."
        '
        'StartTime
        '
        Me.StartTime.Name = "StartTime"
        Me.StartTime.Size = New System.Drawing.Size(100, 23)
        Me.StartTime.Tag = "MenuItem"
        Me.StartTime.Text = "0"
        Me.StartTime.ToolTipText = "The optional target time or frequency grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking the 'Set" & _
    " output times (or frequencies)' menu item." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'StopnsToolStripMenuItem
        '
        Me.StopnsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StopTime})
        Me.StopnsToolStripMenuItem.Name = "StopnsToolStripMenuItem"
        Me.StopnsToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.StopnsToolStripMenuItem.Text = "Stop time (ns) or frequency (GHz)"
        Me.StopnsToolStripMenuItem.ToolTipText = "The optional target time or frequency grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking the 'Set" & _
    " output times (or frequencies)' menu item."
        '
        'StopTime
        '
        Me.StopTime.Name = "StopTime"
        Me.StopTime.Size = New System.Drawing.Size(100, 23)
        Me.StopTime.Tag = "MenuItem"
        Me.StopTime.Text = "10"
        Me.StopTime.ToolTipText = "The optional target time or frequency grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking the 'Set" & _
    " output times (or frequencies)' menu item."
        '
        'StepnsToolStripMenuItem
        '
        Me.StepnsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StepTime})
        Me.StepnsToolStripMenuItem.Name = "StepnsToolStripMenuItem"
        Me.StepnsToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.StepnsToolStripMenuItem.Text = "Step time (ns) or frequency (GHz)"
        Me.StepnsToolStripMenuItem.ToolTipText = "The optional target time or frequency grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking the 'Set" & _
    " output times (or frequencies)' menu item."
        '
        'StepTime
        '
        Me.StepTime.Name = "StepTime"
        Me.StepTime.Size = New System.Drawing.Size(100, 23)
        Me.StepTime.Tag = "MenuItem"
        Me.StepTime.Text = "1"
        Me.StepTime.ToolTipText = "The optional target time or frequency grid used to interpolate inputs by the post" & _
    "-processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This grid is enabled by checking the 'Set" & _
    " output times (or frequencies)' menu item." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'InterpolationMethodToolStripMenuItem
        '
        Me.InterpolationMethodToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MagnitudePhaseInterpolationMethod})
        Me.InterpolationMethodToolStripMenuItem.Name = "InterpolationMethodToolStripMenuItem"
        Me.InterpolationMethodToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.InterpolationMethodToolStripMenuItem.Text = "Interpolation method"
        Me.InterpolationMethodToolStripMenuItem.ToolTipText = resources.GetString("InterpolationMethodToolStripMenuItem.ToolTipText")
        '
        'MagnitudePhaseInterpolationMethod
        '
        Me.MagnitudePhaseInterpolationMethod.AutoCompleteCustomSource.AddRange(New String() {"Real-imaginary interpolation (default)", "Magnitude-phase interpolation for scattering and wave parameters", "Magnitude-phase interpolation for all eomplex quantities"})
        Me.MagnitudePhaseInterpolationMethod.Items.AddRange(New Object() {"Real-imaginary interpolation (default)", "Magnitude-phase interpolation for scattering and wave parameters", "Magnitude-phase interpolation for all complex quantities", "Suppress interpolation (use with caution!)"})
        Me.MagnitudePhaseInterpolationMethod.Name = "MagnitudePhaseInterpolationMethod"
        Me.MagnitudePhaseInterpolationMethod.Size = New System.Drawing.Size(400, 23)
        Me.MagnitudePhaseInterpolationMethod.Tag = "MenuItem"
        Me.MagnitudePhaseInterpolationMethod.ToolTipText = resources.GetString("MagnitudePhaseInterpolationMethod.ToolTipText")
        '
        'SetEpsEffEstimateToolStripMenuItem
        '
        Me.SetEpsEffEstimateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RealPartToolStripMenuItem, Me.ImagPartToolStripMenuItem})
        Me.SetEpsEffEstimateToolStripMenuItem.Name = "SetEpsEffEstimateToolStripMenuItem"
        Me.SetEpsEffEstimateToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.SetEpsEffEstimateToolStripMenuItem.Text = "Set EpsEff estimate"
        '
        'RealPartToolStripMenuItem
        '
        Me.RealPartToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EpsEffR})
        Me.RealPartToolStripMenuItem.Name = "RealPartToolStripMenuItem"
        Me.RealPartToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.RealPartToolStripMenuItem.Text = "Real part"
        Me.RealPartToolStripMenuItem.ToolTipText = "Set real part < 0 for waveguide cuttoff frequency in GHz."
        '
        'EpsEffR
        '
        Me.EpsEffR.Name = "EpsEffR"
        Me.EpsEffR.Size = New System.Drawing.Size(100, 23)
        Me.EpsEffR.Tag = "MenuItem"
        Me.EpsEffR.Text = "1"
        Me.EpsEffR.ToolTipText = "Set real part < 0 for waveguide cuttoff frequency in GHz."
        '
        'ImagPartToolStripMenuItem
        '
        Me.ImagPartToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EpsEffI})
        Me.ImagPartToolStripMenuItem.Name = "ImagPartToolStripMenuItem"
        Me.ImagPartToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.ImagPartToolStripMenuItem.Text = "Imag part (<=0)"
        Me.ImagPartToolStripMenuItem.ToolTipText = "The imaginary part of the effective dielectric constant at 1 GHz."
        '
        'EpsEffI
        '
        Me.EpsEffI.Name = "EpsEffI"
        Me.EpsEffI.Size = New System.Drawing.Size(100, 23)
        Me.EpsEffI.Tag = "MenuItem"
        Me.EpsEffI.Text = "0"
        Me.EpsEffI.ToolTipText = "The imaginary part of the effective dielectric constant at 1 GHz."
        '
        'CloseCalculators
        '
        Me.CloseCalculators.CheckOnClick = True
        Me.CloseCalculators.Name = "CloseCalculators"
        Me.CloseCalculators.Size = New System.Drawing.Size(299, 22)
        Me.CloseCalculators.Tag = "MenuItem"
        Me.CloseCalculators.Text = "Close measurements after each simulation"
        Me.CloseCalculators.ToolTipText = "Use when you create many measurement results with the Post Processor" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and you want to keep memory usage l" & _
    "ow."
        '
        'RunCalculationsInParallel
        '
        Me.RunCalculationsInParallel.Checked = True
        Me.RunCalculationsInParallel.CheckOnClick = True
        Me.RunCalculationsInParallel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RunCalculationsInParallel.Name = "RunCalculationsInParallel"
        Me.RunCalculationsInParallel.Size = New System.Drawing.Size(299, 22)
        Me.RunCalculationsInParallel.Tag = "MenuItem"
        Me.RunCalculationsInParallel.Text = "Run calculations in parallel"
        Me.RunCalculationsInParallel.ToolTipText = "Check to run calculations in parallel on multiprocessor machines."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(296, 6)
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.Enabled = False
        Me.CalibrateToolStripMenuItem.Name = "CalibrateToolStripMenuItem"
        Me.CalibrateToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.CalibrateToolStripMenuItem.Tag = "MenuItem"
        Me.CalibrateToolStripMenuItem.Text = "Run simulation"
        Me.CalibrateToolStripMenuItem.ToolTipText = "Run the covariance and Monte-Carlo simulations."
        '
        'ViewErrorListToolStripMenuItem
        '
        Me.ViewErrorListToolStripMenuItem.Name = "ViewErrorListToolStripMenuItem"
        Me.ViewErrorListToolStripMenuItem.Size = New System.Drawing.Size(299, 22)
        Me.ViewErrorListToolStripMenuItem.Text = "View error list"
        '
        'MatLabToolStripMenuItem
        '
        Me.MatLabToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectMatLabPostProcessorToolStripMenuItem1, Me.AddToInputListToolStripMenuItem, Me.CreateMatLabTemplateToolStripMenuItem, Me.RunMatLabPostProcessor, Me.ToolStripSeparator8, Me.CurrentMatLabVersionToolStripMenuItem, Me.MatLabHelpToolStripMenuItem})
        Me.MatLabToolStripMenuItem.Name = "MatLabToolStripMenuItem"
        Me.MatLabToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.MatLabToolStripMenuItem.Tag = "MenuItem"
        Me.MatLabToolStripMenuItem.Text = "MatLab"
        Me.MatLabToolStripMenuItem.ToolTipText = "These options initialize the MatLab Post Processor." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Go down the list one at a time to set up your" & _
    " Post Prosessor."
        '
        'SelectMatLabPostProcessorToolStripMenuItem1
        '
        Me.SelectMatLabPostProcessorToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OneMultipleinputItemAtATimeToolStripMenuItem, Me.AllMultipleinputItemsAtOnceToolStripMenuItem})
        Me.SelectMatLabPostProcessorToolStripMenuItem1.Name = "SelectMatLabPostProcessorToolStripMenuItem1"
        Me.SelectMatLabPostProcessorToolStripMenuItem1.Size = New System.Drawing.Size(228, 22)
        Me.SelectMatLabPostProcessorToolStripMenuItem1.Text = "Select MatLab Post Processor"
        Me.SelectMatLabPostProcessorToolStripMenuItem1.ToolTipText = "Click here to select one of the the MatLab Post Processors shown at the right." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "You can also select the post p" & _
    "rocessor manually with the pull-down menus." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'OneMultipleinputItemAtATimeToolStripMenuItem
        '
        Me.OneMultipleinputItemAtATimeToolStripMenuItem.Name = "OneMultipleinputItemAtATimeToolStripMenuItem"
        Me.OneMultipleinputItemAtATimeToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.OneMultipleinputItemAtATimeToolStripMenuItem.Text = "One multiple-input item at a time"
        Me.OneMultipleinputItemAtATimeToolStripMenuItem.ToolTipText = "Click here to select a MatLab Post Processor that recursively solves the probelm " & _
    "for each input in the list of multiple-input items."
        '
        'AllMultipleinputItemsAtOnceToolStripMenuItem
        '
        Me.AllMultipleinputItemsAtOnceToolStripMenuItem.Name = "AllMultipleinputItemsAtOnceToolStripMenuItem"
        Me.AllMultipleinputItemsAtOnceToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.AllMultipleinputItemsAtOnceToolStripMenuItem.Text = "All multiple-input items at once"
        Me.AllMultipleinputItemsAtOnceToolStripMenuItem.ToolTipText = "Click here to select a MatLab Post Processor that recursively solves the probelm " & _
    "for each input in the list of multiple-input items." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'AddToInputListToolStripMenuItem
        '
        Me.AddToInputListToolStripMenuItem.Enabled = False
        Me.AddToInputListToolStripMenuItem.Name = "AddToInputListToolStripMenuItem"
        Me.AddToInputListToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.AddToInputListToolStripMenuItem.Tag = "MenuItem"
        Me.AddToInputListToolStripMenuItem.Text = "Add MatLab Input Variable"
        Me.AddToInputListToolStripMenuItem.ToolTipText = "Click to add a new item to the list of MatLab input variables."
        '
        'CreateMatLabTemplateToolStripMenuItem
        '
        Me.CreateMatLabTemplateToolStripMenuItem.Enabled = False
        Me.CreateMatLabTemplateToolStripMenuItem.Name = "CreateMatLabTemplateToolStripMenuItem"
        Me.CreateMatLabTemplateToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.CreateMatLabTemplateToolStripMenuItem.Tag = "MenuItem"
        Me.CreateMatLabTemplateToolStripMenuItem.Text = "Create MatLab Template"
        Me.CreateMatLabTemplateToolStripMenuItem.ToolTipText = "Create a MatLab template file."
        '
        'RunMatLabPostProcessor
        '
        Me.RunMatLabPostProcessor.Name = "RunMatLabPostProcessor"
        Me.RunMatLabPostProcessor.Size = New System.Drawing.Size(228, 22)
        Me.RunMatLabPostProcessor.Tag = "MenuItem"
        Me.RunMatLabPostProcessor.Text = "Run MatLab Post Processor"
        Me.RunMatLabPostProcessor.ToolTipText = "Click here to run the MatLab Post Processor. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The action of this button is the same as cli" & _
    "cking on the Run>Run simulation pull-down menu item."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(225, 6)
        '
        'CurrentMatLabVersionToolStripMenuItem
        '
        Me.CurrentMatLabVersionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTextBox2})
        Me.CurrentMatLabVersionToolStripMenuItem.Name = "CurrentMatLabVersionToolStripMenuItem"
        Me.CurrentMatLabVersionToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.CurrentMatLabVersionToolStripMenuItem.Text = "Current MatLab Version"
        Me.CurrentMatLabVersionToolStripMenuItem.ToolTipText = "This is the version of MatLab that the MatLab Post Processor will attempt to acces" & _
    "s on your computer." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "You should install this version if you have not alread" & _
    "y done so." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripTextBox2
        '
        Me.ToolStripTextBox2.Name = "ToolStripTextBox2"
        Me.ToolStripTextBox2.ReadOnly = True
        Me.ToolStripTextBox2.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox2.Text = "R2016a"
        Me.ToolStripTextBox2.ToolTipText = "This is the version of MatLab that the MatLab Post Processor will attempt to acces" & _
    "s on your computer." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "You should install this version if you have not alread" & _
    "y done so."
        '
        'MatLabHelpToolStripMenuItem
        '
        Me.MatLabHelpToolStripMenuItem.Name = "MatLabHelpToolStripMenuItem"
        Me.MatLabHelpToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.MatLabHelpToolStripMenuItem.Text = "MatLab Help"
        Me.MatLabHelpToolStripMenuItem.ToolTipText = "Load the help file for the MatLab Post Processor."
        '
        'ResidualsToolStripMenuItem
        '
        Me.ResidualsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EstimateUncertaintyFromResiduals, Me.ExperimentNameToolStripMenuItem, Me.GaussianLimitToolStripMenuItem, Me.ConvergenceCriteriaToolStripMenuItem})
        Me.ResidualsToolStripMenuItem.Name = "ResidualsToolStripMenuItem"
        Me.ResidualsToolStripMenuItem.Size = New System.Drawing.Size(68, 20)
        Me.ResidualsToolStripMenuItem.Text = "Residuals"
        '
        'ExperimentNameToolStripMenuItem
        '
        Me.ExperimentNameToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExperimentName})
        Me.ExperimentNameToolStripMenuItem.Name = "ExperimentNameToolStripMenuItem"
        Me.ExperimentNameToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.ExperimentNameToolStripMenuItem.Text = "ExperimentName"
        '
        'ExperimentName
        '
        Me.ExperimentName.Name = "ExperimentName"
        Me.ExperimentName.Size = New System.Drawing.Size(100, 23)
        Me.ExperimentName.Tag = "MenuItem"
        Me.ExperimentName.ToolTipText = "Insert a unique experiment name here."
        '
        'GaussianLimitToolStripMenuItem
        '
        Me.GaussianLimitToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GaussianLimit})
        Me.GaussianLimitToolStripMenuItem.Name = "GaussianLimitToolStripMenuItem"
        Me.GaussianLimitToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.GaussianLimitToolStripMenuItem.Text = "Gaussian Limit"
        Me.GaussianLimitToolStripMenuItem.ToolTipText = "Set the Gausian limit for the residuals." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This limits the excursions in the sensiti" & _
    "vity and Monte-Carlo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "analyses of the residuals, and can make processes mo" & _
    "re stable." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'GaussianLimit
        '
        Me.GaussianLimit.Name = "GaussianLimit"
        Me.GaussianLimit.Size = New System.Drawing.Size(100, 23)
        Me.GaussianLimit.Tag = "MenuItem"
        Me.GaussianLimit.Text = "3.0"
        Me.GaussianLimit.ToolTipText = "Set the Gausian limit for the residuals." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This limits the excursions in the sensiti" & _
    "vity and Monte-Carlo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "analyses of the residuals, and can make processes mo" & _
    "re stable."
        '
        'ConvergenceCriteriaToolStripMenuItem
        '
        Me.ConvergenceCriteriaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GradientStoppingConditionToolStripMenuItem, Me.NormStoppingConditionToolStripMenuItem, Me.DeltaXStoppingConditionToolStripMenuItem, Me.MaximumNumberOfIterationsToolStripMenuItem})
        Me.ConvergenceCriteriaToolStripMenuItem.Name = "ConvergenceCriteriaToolStripMenuItem"
        Me.ConvergenceCriteriaToolStripMenuItem.Size = New System.Drawing.Size(264, 22)
        Me.ConvergenceCriteriaToolStripMenuItem.Text = "Convergence Criteria"
        '
        'GradientStoppingConditionToolStripMenuItem
        '
        Me.GradientStoppingConditionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GradientStoppingCondition})
        Me.GradientStoppingConditionToolStripMenuItem.Name = "GradientStoppingConditionToolStripMenuItem"
        Me.GradientStoppingConditionToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.GradientStoppingConditionToolStripMenuItem.Text = "Gradient stopping condition"
        Me.GradientStoppingConditionToolStripMenuItem.ToolTipText = "Set the gradient stopping condition when a post processor is using ALGLIB"
        '
        'GradientStoppingCondition
        '
        Me.GradientStoppingCondition.Name = "GradientStoppingCondition"
        Me.GradientStoppingCondition.Size = New System.Drawing.Size(100, 23)
        Me.GradientStoppingCondition.Tag = "MenuItem"
        Me.GradientStoppingCondition.Text = "0.000001"
        Me.GradientStoppingCondition.ToolTipText = "Set the gradient stopping condition when a post processor is using ALGLIB"
        '
        'NormStoppingConditionToolStripMenuItem
        '
        Me.NormStoppingConditionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NormStoppingCondition})
        Me.NormStoppingConditionToolStripMenuItem.Name = "NormStoppingConditionToolStripMenuItem"
        Me.NormStoppingConditionToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.NormStoppingConditionToolStripMenuItem.Text = "Norm stopping condition"
        '
        'NormStoppingCondition
        '
        Me.NormStoppingCondition.Name = "NormStoppingCondition"
        Me.NormStoppingCondition.Size = New System.Drawing.Size(100, 23)
        Me.NormStoppingCondition.Tag = "MenuItem"
        Me.NormStoppingCondition.Text = "0.0"
        Me.NormStoppingCondition.ToolTipText = "Set the norm stopping condition when a post processor is using ALGLIB"
        '
        'DeltaXStoppingConditionToolStripMenuItem
        '
        Me.DeltaXStoppingConditionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeltaxStoppingCondition})
        Me.DeltaXStoppingConditionToolStripMenuItem.Name = "DeltaXStoppingConditionToolStripMenuItem"
        Me.DeltaXStoppingConditionToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.DeltaXStoppingConditionToolStripMenuItem.Text = "Delta x stopping condition"
        '
        'DeltaxStoppingCondition
        '
        Me.DeltaxStoppingCondition.Name = "DeltaxStoppingCondition"
        Me.DeltaxStoppingCondition.Size = New System.Drawing.Size(100, 23)
        Me.DeltaxStoppingCondition.Tag = "MenuItem"
        Me.DeltaxStoppingCondition.Text = "0.0"
        Me.DeltaxStoppingCondition.ToolTipText = "Set the delta x stopping condition when a post processor is using ALGLIB"
        '
        'MaximumNumberOfIterationsToolStripMenuItem
        '
        Me.MaximumNumberOfIterationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.maxits})
        Me.MaximumNumberOfIterationsToolStripMenuItem.Name = "MaximumNumberOfIterationsToolStripMenuItem"
        Me.MaximumNumberOfIterationsToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.MaximumNumberOfIterationsToolStripMenuItem.Text = "Maximum number of iterations"
        Me.MaximumNumberOfIterationsToolStripMenuItem.ToolTipText = "The maximum number of iterations for ALGLIB iterative solver"
        '
        'maxits
        '
        Me.maxits.Name = "maxits"
        Me.maxits.Size = New System.Drawing.Size(100, 23)
        Me.maxits.Tag = "MenuItem"
        Me.maxits.Text = "0"
        Me.maxits.ToolTipText = "The maximum number of iterations for ALGLIB iterative solver"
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
        Me.SaveFileDialog1.DefaultExt = "model"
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
        Me.ErrorReportTextBox.Location = New System.Drawing.Point(655, 46)
        Me.ErrorReportTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ErrorReportTextBox.Multiline = True
        Me.ErrorReportTextBox.Name = "ErrorReportTextBox"
        Me.ErrorReportTextBox.Size = New System.Drawing.Size(121, 10)
        Me.ErrorReportTextBox.TabIndex = 16
        Me.ErrorReportTextBox.Tag = "MenuItemNew"
        Me.ErrorReportTextBox.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox3, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 24)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(5)
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 106.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 146.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(884, 623)
        Me.TableLayoutPanel1.TabIndex = 24
        '
        'EstimateUncertaintyFromResiduals
        '
        Me.EstimateUncertaintyFromResiduals.CheckOnClick = True
        Me.EstimateUncertaintyFromResiduals.Name = "EstimateUncertaintyFromResiduals"
        Me.EstimateUncertaintyFromResiduals.Size = New System.Drawing.Size(264, 22)
        Me.EstimateUncertaintyFromResiduals.Tag = "MenuItem"
        Me.EstimateUncertaintyFromResiduals.Text = "Estimate Uncertainty from Residuals"
        Me.EstimateUncertaintyFromResiduals.ToolTipText = "Control whether modules equipted to calculate uncertainties from residuals do so."
        '
        'PostProcessor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 669)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.ErrorReportTextBox)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.HelpProvider1.SetHelpKeyword(Me, "11")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(900, 708)
        Me.MinimumSize = New System.Drawing.Size(900, 708)
        Me.Name = "PostProcessor"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Post Processor"
        Me.ToolTip1.SetToolTip(Me, "Press F1 for help.")
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
