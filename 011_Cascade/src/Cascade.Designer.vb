<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cascade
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Cascade))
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
        Me.CascadeName = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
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
        Me.PlotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsDefinitionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.StopGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.StepGHzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StepFrequency = New System.Windows.Forms.ToolStripTextBox()
        Me.InterpolationMethodToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MagnitudePhaseInterpolationMethod = New System.Windows.Forms.ToolStripComboBox()
        Me.SetEffectiveDielectricConstantToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RealPartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EpsEffR = New System.Windows.Forms.ToolStripTextBox()
        Me.ImaginaryPartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EpsEffI = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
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
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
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
        Me.StatusStrip1.Location = New System.Drawing.Point(5, 475)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(615, 22)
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
        'CascadeName
        '
        Me.CascadeName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.CascadeName, "15")
        Me.HelpProvider1.SetHelpNavigator(Me.CascadeName, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CascadeName.Location = New System.Drawing.Point(2, 15)
        Me.CascadeName.Margin = New System.Windows.Forms.Padding(2)
        Me.CascadeName.Name = "CascadeName"
        Me.HelpProvider1.SetShowHelp(Me.CascadeName, True)
        Me.CascadeName.Size = New System.Drawing.Size(597, 20)
        Me.CascadeName.TabIndex = 19
        Me.CascadeName.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.CascadeName, "A descriptive name fo r the cascade." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.DescriptionTextBox)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox3, "15")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 177)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(601, 272)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Description"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Press F1 for help.")
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.DescriptionTextBox, "15")
        Me.HelpProvider1.SetHelpNavigator(Me.DescriptionTextBox, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DescriptionTextBox.Location = New System.Drawing.Point(2, 15)
        Me.DescriptionTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.HelpProvider1.SetShowHelp(Me.DescriptionTextBox, True)
        Me.DescriptionTextBox.Size = New System.Drawing.Size(597, 255)
        Me.DescriptionTextBox.TabIndex = 0
        Me.DescriptionTextBox.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.DescriptionTextBox, "Press F1 for help.")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CascadeName)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "15")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 7)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(601, 46)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cascade name"
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "Press F1 for help.")
        '
        'GroupBox1
        '
        Me.GroupBox1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox1.Controls.Add(Me.Panel4)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "15")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 57)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(501, 110)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Elements of the cascade"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "Press F1 for help.")
        '
        'Panel4
        '
        Me.Panel4.AutoScroll = True
        Me.Panel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.HelpProvider1.SetHelpKeyword(Me.Panel4, "15")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel4, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Panel4.Location = New System.Drawing.Point(2, 15)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel4.Name = "Panel4"
        Me.HelpProvider1.SetShowHelp(Me.Panel4, True)
        Me.Panel4.Size = New System.Drawing.Size(492, 93)
        Me.Panel4.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.Panel4, "Press F1 for help.")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.CalculateToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(5, 5)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(615, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.toolStripSeparator, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.toolStripSeparator1, Me.ExitToolStripMenuItem})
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
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(126, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'CalculateToolStripMenuItem
        '
        Me.CalculateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlotToolStripMenuItem, Me.SaveSPToolStripMenuItem, Me.SaveAsDefinitionsToolStripMenuItem, Me.ToolStripSeparator2, Me.OpenToolStripMenuItem1, Me.InterpolationMethodToolStripMenuItem, Me.SetEffectiveDielectricConstantToolStripMenuItem, Me.ToolStripSeparator6, Me.SelectResultsDirectoryToolStripMenuItem, Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem, Me.RunCalculationsInParallel, Me.CalibrateToolStripMenuItem})
        Me.CalculateToolStripMenuItem.Name = "CalculateToolStripMenuItem"
        Me.CalculateToolStripMenuItem.Size = New System.Drawing.Size(74, 20)
        Me.CalculateToolStripMenuItem.Text = "&S-Parameters"
        '
        'PlotToolStripMenuItem
        '
        Me.PlotToolStripMenuItem.Name = "PlotToolStripMenuItem"
        Me.PlotToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.PlotToolStripMenuItem.Text = "Plot"
        '
        'SaveSPToolStripMenuItem
        '
        Me.SaveSPToolStripMenuItem.Name = "SaveSPToolStripMenuItem"
        Me.SaveSPToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.SaveSPToolStripMenuItem.Text = "Save"
        '
        'SaveAsDefinitionsToolStripMenuItem
        '
        Me.SaveAsDefinitionsToolStripMenuItem.Name = "SaveAsDefinitionsToolStripMenuItem"
        Me.SaveAsDefinitionsToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.SaveAsDefinitionsToolStripMenuItem.Text = "Save as VNA Definitions"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(254, 6)
        '
        'OpenToolStripMenuItem1
        '
        Me.OpenToolStripMenuItem1.Checked = True
        Me.OpenToolStripMenuItem1.CheckOnClick = True
        Me.OpenToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OpenToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartGHzToolStripMenuItem, Me.StopGHzToolStripMenuItem, Me.StepGHzToolStripMenuItem})
        Me.OpenToolStripMenuItem1.Name = "OpenToolStripMenuItem1"
        Me.OpenToolStripMenuItem1.Size = New System.Drawing.Size(257, 22)
        Me.OpenToolStripMenuItem1.Tag = "MenuItem"
        Me.OpenToolStripMenuItem1.Text = "Set Frequencies"
        Me.OpenToolStripMenuItem1.ToolTipText = "Check to set frequencies manually." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Otherwise, program" & _
    " will try to set frequencies from inputs."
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
        'InterpolationMethodToolStripMenuItem
        '
        Me.InterpolationMethodToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MagnitudePhaseInterpolationMethod})
        Me.InterpolationMethodToolStripMenuItem.Name = "InterpolationMethodToolStripMenuItem"
        Me.InterpolationMethodToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.InterpolationMethodToolStripMenuItem.Text = "Interpolation method"
        Me.InterpolationMethodToolStripMenuItem.ToolTipText = "Choose the prefered interpolation method." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Interpolation may be " & _
    "performed because you set" & "target grids, or simply because data available is on different gr" & _
    "ids."
        '
        'MagnitudePhaseInterpolationMethod
        '
        Me.MagnitudePhaseInterpolationMethod.Items.AddRange(New Object() {"Real-imaginary interpolation (default)", "Magnitude-phase interpolation for scattering and wave parameters", "Magnitude-phase interpolation for all complex quantities"})
        Me.MagnitudePhaseInterpolationMethod.Name = "MagnitudePhaseInterpolationMethod"
        Me.MagnitudePhaseInterpolationMethod.Size = New System.Drawing.Size(400, 20)
        Me.MagnitudePhaseInterpolationMethod.Tag = "MenuItem"
        Me.MagnitudePhaseInterpolationMethod.ToolTipText = "Choose the prefered interpolation method." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Interpolation may be " & _
    "performed because you set" & "target grids, or simply because data available is on different gr" & _
    "ids."
        '
        'SetEffectiveDielectricConstantToolStripMenuItem
        '
        Me.SetEffectiveDielectricConstantToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RealPartToolStripMenuItem, Me.ImaginaryPartToolStripMenuItem})
        Me.SetEffectiveDielectricConstantToolStripMenuItem.Name = "SetEffectiveDielectricConstantToolStripMenuItem"
        Me.SetEffectiveDielectricConstantToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.SetEffectiveDielectricConstantToolStripMenuItem.Text = "Set EpsEff Estimate"
        '
        'RealPartToolStripMenuItem
        '
        Me.RealPartToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EpsEffR})
        Me.RealPartToolStripMenuItem.Name = "RealPartToolStripMenuItem"
        Me.RealPartToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.RealPartToolStripMenuItem.Text = "Real Part"
        Me.RealPartToolStripMenuItem.ToolTipText = "Set real part < 0 for waveguide cuttoff frequency in GHz."
        '
        'EpsEffR
        '
        Me.EpsEffR.Name = "EpsEffR"
        Me.EpsEffR.Size = New System.Drawing.Size(100, 21)
        Me.EpsEffR.Tag = "MenuItem"
        Me.EpsEffR.Text = "1"
        Me.EpsEffR.ToolTipText = "Set real part < 0 for waveguide cuttoff frequency in GHz."
        '
        'ImaginaryPartToolStripMenuItem
        '
        Me.ImaginaryPartToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EpsEffI})
        Me.ImaginaryPartToolStripMenuItem.Name = "ImaginaryPartToolStripMenuItem"
        Me.ImaginaryPartToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.ImaginaryPartToolStripMenuItem.Text = "Imaginary Part (<=0)"
        Me.ImaginaryPartToolStripMenuItem.ToolTipText = "The imaginary part of the effective dielectric constant at 1 GHz."
        '
        'EpsEffI
        '
        Me.EpsEffI.Name = "EpsEffI"
        Me.EpsEffI.Size = New System.Drawing.Size(100, 21)
        Me.EpsEffI.Tag = "MenuItem"
        Me.EpsEffI.Text = "0"
        Me.EpsEffI.ToolTipText = "The imaginary part of the effective dielectric constant at 1 GHz."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(254, 6)
        '
        'SelectResultsDirectoryToolStripMenuItem
        '
        Me.SelectResultsDirectoryToolStripMenuItem.CheckOnClick = True
        Me.SelectResultsDirectoryToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResultsDirectory})
        Me.SelectResultsDirectoryToolStripMenuItem.Name = "SelectResultsDirectoryToolStripMenuItem"
        Me.SelectResultsDirectoryToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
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
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.SelectNumberOfMonteCarloSimulationsToolStripMenuItem.Text = "Select Number of Monte-Carlo Simulations"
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
        Me.RunCalculationsInParallel.Size = New System.Drawing.Size(257, 22)
        Me.RunCalculationsInParallel.Text = "Run calculations in parallel"
        Me.RunCalculationsInParallel.ToolTipText = "Check to run calculations in parallel on multiprocessor machines."
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.Enabled = False
        Me.CalibrateToolStripMenuItem.Name = "CalibrateToolStripMenuItem"
        Me.CalibrateToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.CalibrateToolStripMenuItem.Tag = "MenuItem"
        Me.CalibrateToolStripMenuItem.Text = "Create Result with Uncertainties"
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
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox3, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.TableLayoutPanel1, "15")
        Me.HelpProvider1.SetHelpNavigator(Me.TableLayoutPanel1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(5, 29)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(5)
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel1, True)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(615, 446)
        Me.TableLayoutPanel1.TabIndex = 27
        '
        'Cascade
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(625, 502)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.HelpProvider1.SetHelpKeyword(Me, "15")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(464, 439)
        Me.Name = "Cascade"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Cascade"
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
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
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
    Friend WithEvents CalculateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StopGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StepGHzToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StepFrequency As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SaveAsDefinitionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetEffectiveDielectricConstantToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RealPartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EpsEffR As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ImaginaryPartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EpsEffI As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CascadeName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectResultsDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultsDirectory As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectNumberOfMonteCarloSimulationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberMonteCarloSimulations As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents InterpolationMethodToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MagnitudePhaseInterpolationMethod As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents RunCalculationsInParallel As System.Windows.Forms.ToolStripMenuItem

End Class
