<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterViewer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterViewer))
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
        Me.MakeMeRandom = New System.Windows.Forms.CheckBox()
        Me.AllowCalAlgToVary = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DistributionType = New System.Windows.Forms.ComboBox()
        Me.DistributionLimits = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Units = New System.Windows.Forms.ComboBox()
        Me.MechanismValue = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DescriptiveName = New System.Windows.Forms.TextBox()
        Me.MechanismName = New System.Windows.Forms.TextBox()
        Me.GroupBox60 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox70 = New System.Windows.Forms.GroupBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.GroupBox80 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddDirectoryAndAllSubdirectoriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OverrideUniqueName = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpperGaussianLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LowerGaussianLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.SensitivityanalysisScaleFactorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SensitivityAnalysisScaleFactor = New System.Windows.Forms.ToolStripTextBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Process1 = New System.Diagnostics.Process()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox60.SuspendLayout()
        Me.GroupBox70.SuspendLayout()
        Me.GroupBox80.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.StatusStrip1.Location = New System.Drawing.Point(5, 460)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1108, 22)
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
        'MakeMeRandom
        '
        Me.MakeMeRandom.AutoSize = True
        Me.MakeMeRandom.Location = New System.Drawing.Point(1118, 207)
        Me.MakeMeRandom.Margin = New System.Windows.Forms.Padding(2)
        Me.MakeMeRandom.Name = "MakeMeRandom"
        Me.MakeMeRandom.Size = New System.Drawing.Size(250, 17)
        Me.MakeMeRandom.TabIndex = 29
        Me.MakeMeRandom.Tag = "MenuItem"
        Me.MakeMeRandom.Text = "Parameter varies randomly between calibrations"
        Me.ToolTip1.SetToolTip(Me.MakeMeRandom, "Check this box to treat this parameter as randomly changing from calibration to c" & _
        "alibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "See the help file.")
        Me.MakeMeRandom.UseVisualStyleBackColor = True
        '
        'AllowCalAlgToVary
        '
        Me.AllowCalAlgToVary.AutoSize = True
        Me.AllowCalAlgToVary.Location = New System.Drawing.Point(1118, 225)
        Me.AllowCalAlgToVary.Margin = New System.Windows.Forms.Padding(2)
        Me.AllowCalAlgToVary.Name = "AllowCalAlgToVary"
        Me.AllowCalAlgToVary.Size = New System.Drawing.Size(210, 17)
        Me.AllowCalAlgToVary.TabIndex = 28
        Me.AllowCalAlgToVary.Tag = "MenuItem"
        Me.AllowCalAlgToVary.Text = "Ask calibration algorithm to optimize me"
        Me.ToolTip1.SetToolTip(Me.AllowCalAlgToVary, "Checking this box removes it from the list of parameters to be varied and allows " & _
        "the solution algorithm to optimize the parameter if it can do so.")
        Me.AllowCalAlgToVary.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.DistributionType)
        Me.GroupBox3.Controls.Add(Me.DistributionLimits)
        Me.GroupBox3.Location = New System.Drawing.Point(1119, 160)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(240, 43)
        Me.GroupBox3.TabIndex = 27
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Probability-distribution limits for the parameter"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Probibility limits of the distribution in units selected above.")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 17)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "+/-"
        Me.ToolTip1.SetToolTip(Me.Label1, "Probibility limits of the distribution in units selected above.")
        '
        'DistributionType
        '
        Me.DistributionType.FormattingEnabled = True
        Me.DistributionType.Items.AddRange(New Object() {"Rectangular", "Arc-sine", "Bernoulli (binary)", "Gaussian", "2-D Uniform-Distribution Radius", "2-D Gaussian-Distribution Radius"})
        Me.DistributionType.Location = New System.Drawing.Point(135, 16)
        Me.DistributionType.Margin = New System.Windows.Forms.Padding(2)
        Me.DistributionType.Name = "DistributionType"
        Me.DistributionType.Size = New System.Drawing.Size(102, 21)
        Me.DistributionType.TabIndex = 1
        Me.DistributionType.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.DistributionType, "The type of distribution.")
        '
        'DistributionLimits
        '
        Me.DistributionLimits.Location = New System.Drawing.Point(31, 17)
        Me.DistributionLimits.Margin = New System.Windows.Forms.Padding(2)
        Me.DistributionLimits.Name = "DistributionLimits"
        Me.DistributionLimits.Size = New System.Drawing.Size(101, 20)
        Me.DistributionLimits.TabIndex = 0
        Me.DistributionLimits.Tag = "MenuItem"
        Me.DistributionLimits.Text = "0"
        Me.ToolTip1.SetToolTip(Me.DistributionLimits, "Probibility limits of the distribution in units selected above.")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Units)
        Me.GroupBox2.Controls.Add(Me.MechanismValue)
        Me.GroupBox2.Location = New System.Drawing.Point(1118, 113)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(240, 43)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Mean value of the model parameter"
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "The mean or expected value of the mechanism.")
        '
        'Units
        '
        Me.Units.FormattingEnabled = True
        Me.Units.Items.AddRange(New Object() {"Unitless", "cm", "mm", "um", "GHz", "pF", "nH", "ohm", "mho", "pF/cm", "ns", "ps", "mV", "mA", "mW"})
        Me.Units.Location = New System.Drawing.Point(135, 16)
        Me.Units.Margin = New System.Windows.Forms.Padding(2)
        Me.Units.Name = "Units"
        Me.Units.Size = New System.Drawing.Size(102, 21)
        Me.Units.TabIndex = 2
        Me.Units.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.Units, "The units for this parameter.")
        '
        'MechanismValue
        '
        Me.MechanismValue.Location = New System.Drawing.Point(4, 17)
        Me.MechanismValue.Margin = New System.Windows.Forms.Padding(2)
        Me.MechanismValue.Name = "MechanismValue"
        Me.MechanismValue.Size = New System.Drawing.Size(127, 20)
        Me.MechanismValue.TabIndex = 0
        Me.MechanismValue.Tag = "MenuItem"
        Me.MechanismValue.Text = "0"
        Me.ToolTip1.SetToolTip(Me.MechanismValue, "The mean or expected value of the parameter")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DescriptiveName)
        Me.GroupBox1.Location = New System.Drawing.Point(1118, 44)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(240, 41)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Descriptive name"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "A descriptive name for the model parameter." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This name can be set to overr" & _
        "ide the unique name used by the calculator to determine correlations.")
        '
        'DescriptiveName
        '
        Me.DescriptiveName.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptiveName.Location = New System.Drawing.Point(2, 15)
        Me.DescriptiveName.Margin = New System.Windows.Forms.Padding(2)
        Me.DescriptiveName.Name = "DescriptiveName"
        Me.DescriptiveName.Size = New System.Drawing.Size(236, 20)
        Me.DescriptiveName.TabIndex = 9
        Me.DescriptiveName.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.DescriptiveName, "A descriptive name for the model parameter.")
        '
        'MechanismName
        '
        Me.MechanismName.Location = New System.Drawing.Point(1254, 246)
        Me.MechanismName.Margin = New System.Windows.Forms.Padding(2)
        Me.MechanismName.Name = "MechanismName"
        Me.MechanismName.Size = New System.Drawing.Size(104, 20)
        Me.MechanismName.TabIndex = 24
        Me.MechanismName.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.MechanismName, "This name is used to track and differentiate this parameter from other paramters, " & _
        "and preserve correlations between parameters.")
        Me.MechanismName.Visible = False
        '
        'GroupBox60
        '
        Me.GroupBox60.Controls.Add(Me.TextBox1)
        Me.GroupBox60.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox60, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox60, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox60.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox60.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox60.Name = "GroupBox60"
        Me.GroupBox60.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox60, True)
        Me.GroupBox60.Size = New System.Drawing.Size(262, 41)
        Me.GroupBox60.TabIndex = 26
        Me.GroupBox60.TabStop = False
        Me.GroupBox60.Text = "Descriptive name"
        Me.ToolTip1.SetToolTip(Me.GroupBox60, "A descriptive name for the model parameter." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This name can be set to overr" & _
        "ide the unique name used by the calculator to determine correlations." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpProvider1.SetHelpKeyword(Me.TextBox1, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.TextBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TextBox1.Location = New System.Drawing.Point(2, 15)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox1.Name = "TextBox1"
        Me.HelpProvider1.SetShowHelp(Me.TextBox1, True)
        Me.TextBox1.Size = New System.Drawing.Size(258, 20)
        Me.TextBox1.TabIndex = 9
        Me.TextBox1.Tag = ""
        Me.TextBox1.Text = "NewParameter"
        Me.ToolTip1.SetToolTip(Me.TextBox1, "A descriptive name for the model parameter." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'GroupBox70
        '
        Me.GroupBox70.Controls.Add(Me.ComboBox1)
        Me.GroupBox70.Controls.Add(Me.TextBox2)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox70, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox70, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox70.Location = New System.Drawing.Point(268, 2)
        Me.GroupBox70.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox70.Name = "GroupBox70"
        Me.GroupBox70.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox70, True)
        Me.GroupBox70.Size = New System.Drawing.Size(240, 43)
        Me.GroupBox70.TabIndex = 27
        Me.GroupBox70.TabStop = False
        Me.GroupBox70.Text = "Mean value of the model parameter"
        Me.ToolTip1.SetToolTip(Me.GroupBox70, "The mean or expected value of the mechanism." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ComboBox1, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.ComboBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ComboBox1.Items.AddRange(New Object() {"Unitless", "cm", "mm", "um", "GHz", "pF", "nH", "ohm", "mho", "pF/cm", "ns", "ps", "mV", "mA", "mW"})
        Me.ComboBox1.Location = New System.Drawing.Point(135, 16)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox1.Name = "ComboBox1"
        Me.HelpProvider1.SetShowHelp(Me.ComboBox1, True)
        Me.ComboBox1.Size = New System.Drawing.Size(102, 21)
        Me.ComboBox1.TabIndex = 2
        Me.ComboBox1.Tag = ""
        Me.ToolTip1.SetToolTip(Me.ComboBox1, "The units for this parameter." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'TextBox2
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TextBox2, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.TextBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TextBox2.Location = New System.Drawing.Point(4, 17)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox2.Name = "TextBox2"
        Me.HelpProvider1.SetShowHelp(Me.TextBox2, True)
        Me.TextBox2.Size = New System.Drawing.Size(127, 20)
        Me.TextBox2.TabIndex = 0
        Me.TextBox2.Tag = ""
        Me.TextBox2.Text = "0"
        Me.ToolTip1.SetToolTip(Me.TextBox2, "The mean or expected value of the parameter" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'GroupBox80
        '
        Me.GroupBox80.Controls.Add(Me.Label2)
        Me.GroupBox80.Controls.Add(Me.ComboBox2)
        Me.GroupBox80.Controls.Add(Me.TextBox3)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox80, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox80, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox80.Location = New System.Drawing.Point(513, 2)
        Me.GroupBox80.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox80.Name = "GroupBox80"
        Me.GroupBox80.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox80, True)
        Me.GroupBox80.Size = New System.Drawing.Size(240, 43)
        Me.GroupBox80.TabIndex = 28
        Me.GroupBox80.TabStop = False
        Me.GroupBox80.Text = "Probability-distribution limits for the parameter"
        Me.ToolTip1.SetToolTip(Me.GroupBox80, "Probibility limits of the distribution in units selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.Label2, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.Label2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label2.Location = New System.Drawing.Point(8, 17)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.HelpProvider1.SetShowHelp(Me.Label2, True)
        Me.Label2.Size = New System.Drawing.Size(21, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "+/-"
        Me.ToolTip1.SetToolTip(Me.Label2, "Probibility limits of the distribution in units selected above.")
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.ComboBox2, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.ComboBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.ComboBox2.Items.AddRange(New Object() {"Rectangular", "Arc-sine", "Bernoulli (binary)", "Gaussian", "2-D Uniform-Distribution Radius", "2-D Gaussian-Distribution Radius"})
        Me.ComboBox2.Location = New System.Drawing.Point(135, 16)
        Me.ComboBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox2.Name = "ComboBox2"
        Me.HelpProvider1.SetShowHelp(Me.ComboBox2, True)
        Me.ComboBox2.Size = New System.Drawing.Size(102, 21)
        Me.ComboBox2.TabIndex = 1
        Me.ComboBox2.Tag = ""
        Me.ToolTip1.SetToolTip(Me.ComboBox2, "The type of distribution." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'TextBox3
        '
        Me.HelpProvider1.SetHelpKeyword(Me.TextBox3, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.TextBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.TextBox3.Location = New System.Drawing.Point(31, 17)
        Me.TextBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox3.Name = "TextBox3"
        Me.HelpProvider1.SetShowHelp(Me.TextBox3, True)
        Me.TextBox3.Size = New System.Drawing.Size(101, 20)
        Me.TextBox3.TabIndex = 0
        Me.TextBox3.Tag = ""
        Me.TextBox3.Text = "0"
        Me.ToolTip1.SetToolTip(Me.TextBox3, "Probibility limits of the distribution in units selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.CheckBox1, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.CheckBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CheckBox1.Location = New System.Drawing.Point(2, 2)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.HelpProvider1.SetShowHelp(Me.CheckBox1, True)
        Me.CheckBox1.Size = New System.Drawing.Size(250, 17)
        Me.CheckBox1.TabIndex = 30
        Me.CheckBox1.Tag = ""
        Me.CheckBox1.Text = "Parameter varies randomly between calibrations"
        Me.ToolTip1.SetToolTip(Me.CheckBox1, "Check this box to treat this parameter as randomly changing from calibration to c" & _
        "alibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "See the help file. Press F1 for help.")
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.CheckBox2, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.CheckBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.CheckBox2.Location = New System.Drawing.Point(2, 24)
        Me.CheckBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox2.Name = "CheckBox2"
        Me.HelpProvider1.SetShowHelp(Me.CheckBox2, True)
        Me.CheckBox2.Size = New System.Drawing.Size(210, 17)
        Me.CheckBox2.TabIndex = 31
        Me.CheckBox2.Tag = ""
        Me.CheckBox2.Text = "Ask calibration algorithm to optimize me"
        Me.ToolTip1.SetToolTip(Me.CheckBox2, "Checking this box removes it from the list of parameters to be varied and allows " & _
        "the solution algorithm to optimize the parameter if it can do so." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "" & _
        "Press F1 for help.")
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox10, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox10, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox10.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox10, True)
        Me.GroupBox10.Size = New System.Drawing.Size(1104, 352)
        Me.GroupBox10.TabIndex = 22
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "List of parameters"
        Me.ToolTip1.SetToolTip(Me.GroupBox10, "Press F1 for help.")
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox20, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox20, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox20.Location = New System.Drawing.Point(3, 359)
        Me.GroupBox20.Name = "GroupBox20"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox20, True)
        Me.GroupBox20.Size = New System.Drawing.Size(1102, 69)
        Me.GroupBox20.TabIndex = 23
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Create new parameter and add it to the list"
        Me.ToolTip1.SetToolTip(Me.GroupBox20, "Press F1 for help.")
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 245.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 245.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 260.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox80, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Button1, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox70, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox60, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1096, 50)
        Me.TableLayoutPanel2.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TableLayoutPanel2, "Press F1 for help.")
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.Button1, "46")
        Me.HelpProvider1.SetHelpNavigator(Me.Button1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Button1.Location = New System.Drawing.Point(1019, 3)
        Me.Button1.Name = "Button1"
        Me.HelpProvider1.SetShowHelp(Me.Button1, True)
        Me.Button1.Size = New System.Drawing.Size(74, 44)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "CREATE NEW"
        Me.ToolTip1.SetToolTip(Me.Button1, "Press F1 for help.")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBox2, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBox1, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(759, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(254, 44)
        Me.TableLayoutPanel3.TabIndex = 29
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.AddToListToolStripMenuItem, Me.HelpToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(5, 5)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1108, 24)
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
        'AddToListToolStripMenuItem
        '
        Me.AddToListToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddFilesToolStripMenuItem, Me.AddDirectoryToolStripMenuItem, Me.AddDirectoryAndAllSubdirectoriesToolStripMenuItem, Me.ClearListToolStripMenuItem})
        Me.AddToListToolStripMenuItem.Name = "AddToListToolStripMenuItem"
        Me.AddToListToolStripMenuItem.Size = New System.Drawing.Size(73, 20)
        Me.AddToListToolStripMenuItem.Text = "Add to list"
        '
        'AddFilesToolStripMenuItem
        '
        Me.AddFilesToolStripMenuItem.Name = "AddFilesToolStripMenuItem"
        Me.AddFilesToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.AddFilesToolStripMenuItem.Text = "Add file(s)"
        '
        'AddDirectoryToolStripMenuItem
        '
        Me.AddDirectoryToolStripMenuItem.Name = "AddDirectoryToolStripMenuItem"
        Me.AddDirectoryToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.AddDirectoryToolStripMenuItem.Text = "Add directory contents"
        '
        'AddDirectoryAndAllSubdirectoriesToolStripMenuItem
        '
        Me.AddDirectoryAndAllSubdirectoriesToolStripMenuItem.Name = "AddDirectoryAndAllSubdirectoriesToolStripMenuItem"
        Me.AddDirectoryAndAllSubdirectoriesToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.AddDirectoryAndAllSubdirectoriesToolStripMenuItem.Text = "Add directory and all subdirectory contents"
        '
        'ClearListToolStripMenuItem
        '
        Me.ClearListToolStripMenuItem.Name = "ClearListToolStripMenuItem"
        Me.ClearListToolStripMenuItem.Size = New System.Drawing.Size(302, 22)
        Me.ClearListToolStripMenuItem.Text = "Clear list"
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
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OverrideUniqueName, Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem, Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem, Me.SensitivityanalysisScaleFactorToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        Me.OptionsToolStripMenuItem.Visible = False
        '
        'OverrideUniqueName
        '
        Me.OverrideUniqueName.CheckOnClick = True
        Me.OverrideUniqueName.Name = "OverrideUniqueName"
        Me.OverrideUniqueName.Size = New System.Drawing.Size(397, 22)
        Me.OverrideUniqueName.Tag = "MenuItem"
        Me.OverrideUniqueName.Text = "Descriptive name over-rides file name to track correlations"
        Me.OverrideUniqueName.ToolTipText = "Use the descriptive name to maintain correlations rather than the file name." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "By default the" & _
    " file name is used for this purpose because it is usually unique."
        '
        'UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem
        '
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpperGaussianLimit})
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.Name = "UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem"
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.Size = New System.Drawing.Size(397, 22)
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.Text = "Upper Gaussian-distribuition truncation limit (sigma)"
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.ToolTipText = resources.GetString("UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.ToolTipText")
        '
        'UpperGaussianLimit
        '
        Me.UpperGaussianLimit.Name = "UpperGaussianLimit"
        Me.UpperGaussianLimit.Size = New System.Drawing.Size(100, 23)
        Me.UpperGaussianLimit.Tag = "MenuItem"
        Me.UpperGaussianLimit.Text = "3.0"
        Me.UpperGaussianLimit.ToolTipText = resources.GetString("UpperGaussianLimit.ToolTipText")
        '
        'LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem
        '
        Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LowerGaussianLimit})
        Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem.Name = "LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem"
        Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem.Size = New System.Drawing.Size(397, 22)
        Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem.Text = "Lower Gaussian-distribuition truncation limit (positive sigma)"
        Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem.ToolTipText = resources.GetString("LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem.ToolT" & _
        "ipText")
        '
        'LowerGaussianLimit
        '
        Me.LowerGaussianLimit.Name = "LowerGaussianLimit"
        Me.LowerGaussianLimit.Size = New System.Drawing.Size(100, 23)
        Me.LowerGaussianLimit.Tag = "MenuItem"
        Me.LowerGaussianLimit.Text = "3.0"
        Me.LowerGaussianLimit.ToolTipText = resources.GetString("LowerGaussianLimit.ToolTipText")
        '
        'SensitivityanalysisScaleFactorToolStripMenuItem
        '
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SensitivityAnalysisScaleFactor})
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.Name = "SensitivityanalysisScaleFactorToolStripMenuItem"
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.Size = New System.Drawing.Size(397, 22)
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.Text = "Sensitivity-analysis scale factor"
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.ToolTipText = "The parameter will be pertubed by this factor multiplied by the standard deviation" & _
    " of the distribution to determing the sensitivity."
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.Visible = False
        '
        'SensitivityAnalysisScaleFactor
        '
        Me.SensitivityAnalysisScaleFactor.Name = "SensitivityAnalysisScaleFactor"
        Me.SensitivityAnalysisScaleFactor.Size = New System.Drawing.Size(100, 23)
        Me.SensitivityAnalysisScaleFactor.Tag = "MenuItem"
        Me.SensitivityAnalysisScaleFactor.Text = "1.0"
        Me.SensitivityAnalysisScaleFactor.ToolTipText = resources.GetString("SensitivityAnalysisScaleFactor.ToolTipText")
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
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.Filter = "*.parameter"
        Me.FileSystemWatcher1.IncludeSubdirectories = True
        Me.FileSystemWatcher1.NotifyFilter = System.IO.NotifyFilters.LastWrite
        Me.FileSystemWatcher1.Path = If(System.IO.Directory.Exists("c:\"), "c:\", System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile))
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox10, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox20, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(5, 29)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1108, 431)
        Me.TableLayoutPanel1.TabIndex = 23
        '
        'ParameterViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1118, 487)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.MakeMeRandom)
        Me.Controls.Add(Me.AllowCalAlgToVary)
        Me.Controls.Add(Me.MechanismName)
        Me.HelpProvider1.SetHelpKeyword(Me, "46")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(614, 495)
        Me.Name = "ParameterViewer"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Parameter Viewer"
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
        Me.GroupBox60.ResumeLayout(False)
        Me.GroupBox60.PerformLayout()
        Me.GroupBox70.ResumeLayout(False)
        Me.GroupBox70.PerformLayout()
        Me.GroupBox80.ResumeLayout(False)
        Me.GroupBox80.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip3.ResumeLayout(False)
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents AddToListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddDirectoryAndAllSubdirectoriesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents ClearListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptiveName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Units As System.Windows.Forms.ComboBox
    Friend WithEvents MechanismValue As System.Windows.Forms.TextBox
    Friend WithEvents MakeMeRandom As System.Windows.Forms.CheckBox
    Friend WithEvents AllowCalAlgToVary As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DistributionType As System.Windows.Forms.ComboBox
    Friend WithEvents DistributionLimits As System.Windows.Forms.TextBox
    Friend WithEvents MechanismName As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox80 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox70 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox60 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OverrideUniqueName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpperGaussianLimit As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LowerGaussianLimit As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SensitivityanalysisScaleFactorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SensitivityAnalysisScaleFactor As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
