<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Model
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Model))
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
        Me.DifferentialModel = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewAllModelParametersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshListedValuesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalculateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.FrequenciesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.StopGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.StepGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StepFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.SetEpEffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EpsEffR = New System.Windows.Forms.ToolStripTextBox()
        Me.ImagPartAt1GHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EpsEffI = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectResultsDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultsDirectory = New System.Windows.Forms.ToolStripTextBox()
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberMonteCarloSimulations = New System.Windows.Forms.ToolStripTextBox()
        Me.RunCalculationsInParallel = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalibrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripSeparator3, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.PasteToolStripMenuItem1, Me.ToolStripMenuItem4})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(153, 120)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem1.Text = "Edit"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem2.Text = "Create new"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem3.Text = "&Browse for existing"
        '
        'PasteToolStripMenuItem1
        '
        Me.PasteToolStripMenuItem1.Name = "PasteToolStripMenuItem1"
        Me.PasteToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.PasteToolStripMenuItem1.Text = "Paste"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem4.Text = "Delete"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(5, 571)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(457, 22)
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
        Me.ModelDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.ModelDescription, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.ModelDescription, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ModelDescription.Location = New System.Drawing.Point(2, 15)
        Me.ModelDescription.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelDescription.Multiline = True
        Me.ModelDescription.Name = "ModelDescription"
        Me.ModelDescription.ReadOnly = True
        Me.ModelDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.HelpProvider1.SetShowHelp(Me.ModelDescription, True)
        Me.ModelDescription.Size = New System.Drawing.Size(449, 60)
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
        Me.ModelType.Size = New System.Drawing.Size(380, 21)
        Me.ModelType.TabIndex = 21
        Me.ModelType.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelType, "The group that authored the model.")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.Label3, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.Label3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label3.Location = New System.Drawing.Point(7, 47)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.HelpProvider1.SetShowHelp(Me.Label3, True)
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Selection"
        Me.ToolTip1.SetToolTip(Me.Label3, "Select the specific model here" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'ModelGroup
        '
        Me.ModelGroup.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ModelGroup, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.ModelGroup, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ModelGroup.Location = New System.Drawing.Point(65, 17)
        Me.ModelGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelGroup.Name = "ModelGroup"
        Me.HelpProvider1.SetShowHelp(Me.ModelGroup, True)
        Me.ModelGroup.Size = New System.Drawing.Size(380, 21)
        Me.ModelGroup.TabIndex = 20
        Me.ModelGroup.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelGroup, "The general category of model." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.Label2, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.Label2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label2.Location = New System.Drawing.Point(7, 20)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.HelpProvider1.SetShowHelp(Me.Label2, True)
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Category"
        Me.ToolTip1.SetToolTip(Me.Label2, "The general category of model." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'ModelOrigin
        '
        Me.ModelOrigin.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ModelOrigin, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.ModelOrigin, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ModelOrigin.Items.AddRange(New Object() {"Selection 1", "Selection 2", "Selection 3"})
        Me.ModelOrigin.Location = New System.Drawing.Point(65, 41)
        Me.ModelOrigin.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelOrigin.Name = "ModelOrigin"
        Me.HelpProvider1.SetShowHelp(Me.ModelOrigin, True)
        Me.ModelOrigin.Size = New System.Drawing.Size(380, 21)
        Me.ModelOrigin.TabIndex = 22
        Me.ModelOrigin.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelOrigin, "The group that authored the model." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.ModelOrigin.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 47)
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
        Me.HelpProvider1.SetHelpKeyword(Me.ModelName, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.ModelName, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ModelName.Location = New System.Drawing.Point(65, 69)
        Me.ModelName.Margin = New System.Windows.Forms.Padding(2)
        Me.ModelName.Name = "ModelName"
        Me.HelpProvider1.SetShowHelp(Me.ModelName, True)
        Me.ModelName.Size = New System.Drawing.Size(380, 20)
        Me.ModelName.TabIndex = 19
        Me.ModelName.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.ModelName, "A name for this model." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'DifferentialModel
        '
        Me.DifferentialModel.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.DifferentialModel, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.DifferentialModel, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DifferentialModel.Location = New System.Drawing.Point(2, 522)
        Me.DifferentialModel.Margin = New System.Windows.Forms.Padding(2)
        Me.DifferentialModel.Name = "DifferentialModel"
        Me.HelpProvider1.SetShowHelp(Me.DifferentialModel, True)
        Me.DifferentialModel.Size = New System.Drawing.Size(326, 17)
        Me.DifferentialModel.TabIndex = 16
        Me.DifferentialModel.Tag = "MenuItem"
        Me.DifferentialModel.Text = "Only include variation of this model from its mean in the analysis."
        Me.ToolTip1.SetToolTip(Me.DifferentialModel, resources.GetString("DifferentialModel.ToolTip"))
        Me.DifferentialModel.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ModelDescription)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox3, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox3.Location = New System.Drawing.Point(2, 360)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(453, 77)
        Me.GroupBox3.TabIndex = 23
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Description"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Press F1 for help.")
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
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox2.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(453, 101)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Model"
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "Press F1 for help.")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.Label4, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.Label4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label4.Location = New System.Drawing.Point(7, 72)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.HelpProvider1.SetShowHelp(Me.Label4, True)
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Name"
        Me.ToolTip1.SetToolTip(Me.Label4, "Press F1 for help.")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel4)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 111)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(453, 245)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameters of the model (list of mechanisms)"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "Press F1 for help.")
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.Panel4, "13")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel4.Location = New System.Drawing.Point(2, 15)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.HelpProvider1.SetShowHelp(Me.Panel4, True)
        Me.Panel4.Size = New System.Drawing.Size(449, 228)
        Me.Panel4.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.Panel4, "Press F1 for help.")
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.DescriptionTextBox, "15")
        Me.HelpProvider1.SetHelpNavigator(Me.DescriptionTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(3, 16)
        Me.DescriptionTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.HelpProvider1.SetShowHelp(Me.DescriptionTextBox, True)
        Me.DescriptionTextBox.Size = New System.Drawing.Size(445, 56)
        Me.DescriptionTextBox.TabIndex = 1
        Me.DescriptionTextBox.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.DescriptionTextBox, "Press F1 for help.")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.CalculateToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(5, 5)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(457, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.toolStripSeparator, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.ToolStripSeparator6, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(31, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Image = CType(resources.GetObject("NewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NewToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.NewToolStripMenuItem.Text = "&New"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Image = CType(resources.GetObject("OpenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.OpenToolStripMenuItem.Text = "&Open"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(126, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save &As"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(126, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewAllModelParametersToolStripMenuItem, Me.RefreshListedValuesToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.OptionsToolStripMenuItem.Text = "View"
        Me.OptionsToolStripMenuItem.ToolTipText = "Loads all of the parameters of this model into the Parameter Viewer."
        '
        'ViewAllModelParametersToolStripMenuItem
        '
        Me.ViewAllModelParametersToolStripMenuItem.Name = "ViewAllModelParametersToolStripMenuItem"
        Me.ViewAllModelParametersToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ViewAllModelParametersToolStripMenuItem.Text = "View all model parameters"
        '
        'RefreshListedValuesToolStripMenuItem
        '
        Me.RefreshListedValuesToolStripMenuItem.Name = "RefreshListedValuesToolStripMenuItem"
        Me.RefreshListedValuesToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.RefreshListedValuesToolStripMenuItem.Text = "Refresh listed values"
        '
        'CalculateToolStripMenuItem
        '
        Me.CalculateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlotToolStripMenuItem, Me.SaveToolStripMenuItem3, Me.ToolStripSeparator2, Me.FrequenciesToolStripMenuItem, Me.SetEpEffToolStripMenuItem, Me.ToolStripSeparator1, Me.SelectResultsDirectoryToolStripMenuItem, Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem, Me.RunCalculationsInParallel, Me.CalibrateToolStripMenuItem})
        Me.CalculateToolStripMenuItem.Name = "CalculateToolStripMenuItem"
        Me.CalculateToolStripMenuItem.Size = New System.Drawing.Size(74, 20)
        Me.CalculateToolStripMenuItem.Text = "&S-Parameters"
        '
        'PlotToolStripMenuItem
        '
        Me.PlotToolStripMenuItem.Name = "PlotToolStripMenuItem"
        Me.PlotToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.PlotToolStripMenuItem.Text = "Plot"
        Me.PlotToolStripMenuItem.ToolTipText = "MenuItem"
        '
        'SaveToolStripMenuItem3
        '
        Me.SaveToolStripMenuItem3.Name = "SaveToolStripMenuItem3"
        Me.SaveToolStripMenuItem3.Size = New System.Drawing.Size(255, 22)
        Me.SaveToolStripMenuItem3.Text = "Save"
        Me.SaveToolStripMenuItem3.ToolTipText = "MenuItem"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(252, 6)
        '
        'FrequenciesToolStripMenuItem
        '
        Me.FrequenciesToolStripMenuItem.Checked = True
        Me.FrequenciesToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FrequenciesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartGHzToolStripMenuItem, Me.StopGHzToolStripMenuItem, Me.StepGHzToolStripMenuItem})
        Me.FrequenciesToolStripMenuItem.Name = "FrequenciesToolStripMenuItem"
        Me.FrequenciesToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.FrequenciesToolStripMenuItem.Tag = ""
        Me.FrequenciesToolStripMenuItem.Text = "Set frequencies"
        Me.FrequenciesToolStripMenuItem.ToolTipText = "Set frequencies manually here."
        '
        'StartGHzToolStripMenuItem
        '
        Me.StartGHzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartFrequency})
        Me.StartGHzToolStripMenuItem.Name = "StartGHzToolStripMenuItem"
        Me.StartGHzToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.StartGHzToolStripMenuItem.Text = "Start (GHz)"
        '
        'StartFrequency
        '
        Me.StartFrequency.Name = "StartFrequency"
        Me.StartFrequency.Size = New System.Drawing.Size(100, 21)
        Me.StartFrequency.Tag = "MenuItem"
        Me.StartFrequency.Text = "1"
        Me.StartFrequency.ToolTipText = "Set the start, stop, and step frequencies before plotting results"
        '
        'StopGHzToolStripMenuItem
        '
        Me.StopGHzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StopFrequency})
        Me.StopGHzToolStripMenuItem.Name = "StopGHzToolStripMenuItem"
        Me.StopGHzToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.StopGHzToolStripMenuItem.Text = "Stop (GHz)"
        '
        'StopFrequency
        '
        Me.StopFrequency.Name = "StopFrequency"
        Me.StopFrequency.Size = New System.Drawing.Size(100, 21)
        Me.StopFrequency.Tag = "MenuItem"
        Me.StopFrequency.Text = "50"
        Me.StopFrequency.ToolTipText = "Set the start, stop, and step frequencies before plotting results"
        '
        'StepGHzToolStripMenuItem
        '
        Me.StepGHzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StepFrequency})
        Me.StepGHzToolStripMenuItem.Name = "StepGHzToolStripMenuItem"
        Me.StepGHzToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.StepGHzToolStripMenuItem.Text = "Step (GHz)"
        '
        'StepFrequency
        '
        Me.StepFrequency.Name = "StepFrequency"
        Me.StepFrequency.Size = New System.Drawing.Size(100, 21)
        Me.StepFrequency.Tag = "MenuItem"
        Me.StepFrequency.Text = "1"
        Me.StepFrequency.ToolTipText = "Set the start, stop, and step frequencies before plotting results"
        '
        'SetEpEffToolStripMenuItem
        '
        Me.SetEpEffToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem, Me.ImagPartAt1GHzToolStripMenuItem})
        Me.SetEpEffToolStripMenuItem.Name = "SetEpEffToolStripMenuItem"
        Me.SetEpEffToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.SetEpEffToolStripMenuItem.Text = "Set EpEff"
        '
        'RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem
        '
        Me.RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EpsEffR})
        Me.RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem.Name = "RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem"
        Me.RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem.Text = "Real part"
        Me.RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem.ToolTipText = "Set real part < 0 for waveguide cuttoff frequency in GHz."
        '
        'EpsEffR
        '
        Me.EpsEffR.Name = "EpsEffR"
        Me.EpsEffR.Size = New System.Drawing.Size(100, 21)
        Me.EpsEffR.Tag = "MenuItem"
        Me.EpsEffR.Text = "1"
        Me.EpsEffR.ToolTipText = "Set real part < 0 for waveguide cuttoff frequency in GHz."
        '
        'ImagPartAt1GHzToolStripMenuItem
        '
        Me.ImagPartAt1GHzToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EpsEffI})
        Me.ImagPartAt1GHzToolStripMenuItem.Name = "ImagPartAt1GHzToolStripMenuItem"
        Me.ImagPartAt1GHzToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ImagPartAt1GHzToolStripMenuItem.Text = "Imag part at 1 GHz (<=0)"
        Me.ImagPartAt1GHzToolStripMenuItem.ToolTipText = "The imaginary part of the effective dielectric constant at 1 GHz."
        '
        'EpsEffI
        '
        Me.EpsEffI.Name = "EpsEffI"
        Me.EpsEffI.Size = New System.Drawing.Size(100, 21)
        Me.EpsEffI.Tag = "MenuItem"
        Me.EpsEffI.Text = "0"
        Me.EpsEffI.ToolTipText = "The imaginary part of the effective dielectric constant at 1 GHz."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(252, 6)
        '
        'SelectResultsDirectoryToolStripMenuItem
        '
        Me.SelectResultsDirectoryToolStripMenuItem.CheckOnClick = True
        Me.SelectResultsDirectoryToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResultsDirectory})
        Me.SelectResultsDirectoryToolStripMenuItem.Name = "SelectResultsDirectoryToolStripMenuItem"
        Me.SelectResultsDirectoryToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.SelectResultsDirectoryToolStripMenuItem.Tag = "MenuItem"
        Me.SelectResultsDirectoryToolStripMenuItem.Text = "Override default results directory"
        '
        'ResultsDirectory
        '
        Me.ResultsDirectory.Name = "ResultsDirectory"
        Me.ResultsDirectory.Size = New System.Drawing.Size(600, 21)
        Me.ResultsDirectory.Tag = "MenuItem"
        '
        'SelectNumberOfMonteCarloSimulationsToolStripMenuItem
        '
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberMonteCarloSimulations})
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.Name = "SelectNumberOfMonteCarloSimulationsToolStripMenuItem"
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.Text = "Select number of Monte-Carlo simulations"
        '
        'NumberMonteCarloSimulations
        '
        Me.NumberMonteCarloSimulations.Name = "NumberMonteCarloSimulations"
        Me.NumberMonteCarloSimulations.Size = New System.Drawing.Size(100, 21)
        Me.NumberMonteCarloSimulations.Tag = "MenuItem"
        Me.NumberMonteCarloSimulations.Text = "1000"
        '
        'RunCalculationsInParallel
        '
        Me.RunCalculationsInParallel.Checked = True
        Me.RunCalculationsInParallel.CheckOnClick = True
        Me.RunCalculationsInParallel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RunCalculationsInParallel.Name = "RunCalculationsInParallel"
        Me.RunCalculationsInParallel.Size = New System.Drawing.Size(255, 22)
        Me.RunCalculationsInParallel.Tag = "MenuItem"
        Me.RunCalculationsInParallel.Text = "Run calculations in parallel"
        Me.RunCalculationsInParallel.ToolTipText = "Check to run calculations in parallel on multiprocessor machines."
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.Enabled = False
        Me.CalibrateToolStripMenuItem.Name = "CalibrateToolStripMenuItem"
        Me.CalibrateToolStripMenuItem.Size = New System.Drawing.Size(255, 22)
        Me.CalibrateToolStripMenuItem.Tag = "MenuItem"
        Me.CalibrateToolStripMenuItem.Text = "Create result with uncertainties"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.toolStripSeparator5, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.ContentsToolStripMenuItem.Text = "Help"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(100, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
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
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(102, 98)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(101, 22)
        Me.ToolStripMenuItem7.Text = "&Browse"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(98, 6)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(101, 22)
        Me.ToolStripMenuItem8.Text = "Paste"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(101, 22)
        Me.ToolStripMenuItem9.Text = "Delete"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DifferentialModel, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox4, 0, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(5, 29)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 109.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.46624!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 19.76688!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 19.76688!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(457, 542)
        Me.TableLayoutPanel1.TabIndex = 24
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.DescriptionTextBox)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(3, 442)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(451, 75)
        Me.GroupBox4.TabIndex = 24
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Documentation"
        '
        'Model
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 598)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.HelpProvider1.SetHelpKeyword(Me, "13")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(483, 636)
        Me.Name = "Model"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Model"
        Me.ToolTip1.SetToolTip(Me, "Press F1 for help.")
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ModelName As System.Windows.Forms.TextBox
    Friend WithEvents ModelGroup As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ModelType As System.Windows.Forms.ComboBox
    Friend WithEvents CalculateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ModelDescription As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrequenciesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StopGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StepGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ModelOrigin As System.Windows.Forms.ComboBox
    Friend WithEvents SetEpEffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RealPart0ForWGCuttoffFreqInGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EpsEffR As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ImagPartAt1GHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EpsEffI As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DifferentialModel As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewAllModelParametersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectResultsDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultsDirectory As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SelectNumberOfMonteCarloSimulationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberMonteCarloSimulations As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents RefreshListedValuesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RunCalculationsInParallel As System.Windows.Forms.ToolStripMenuItem

End Class
