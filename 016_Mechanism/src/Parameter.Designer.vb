<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Parameter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Parameter))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OverrideUniqueName = New System.Windows.Forms.ToolStripMenuItem()
        Me.StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpperGaussianLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LowerGaussianLimit = New System.Windows.Forms.ToolStripTextBox()
        Me.SensitivityanalysisScaleFactorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SensitivityAnalysisScaleFactor = New System.Windows.Forms.ToolStripTextBox()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MechanismName = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DescriptiveName = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Units = New System.Windows.Forms.ComboBox()
        Me.MechanismValue = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dof = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DistributionType = New System.Windows.Forms.ComboBox()
        Me.DistributionLimits = New System.Windows.Forms.TextBox()
        Me.StandardUncertainty = New System.Windows.Forms.Label()
        Me.AllowCalAlgToVary = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MakeMeRandom = New System.Windows.Forms.CheckBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(334, 24)
        Me.MenuStrip1.TabIndex = 0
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
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OverrideUniqueName, Me.StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem, Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem, Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem, Me.SensitivityanalysisScaleFactorToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'OverrideUniqueName
        '
        Me.OverrideUniqueName.CheckOnClick = True
        Me.OverrideUniqueName.Name = "OverrideUniqueName"
        Me.OverrideUniqueName.Size = New System.Drawing.Size(409, 22)
        Me.OverrideUniqueName.Tag = "MenuItem"
        Me.OverrideUniqueName.Text = "Descriptive name over-rides file name to track correlations"
        Me.OverrideUniqueName.ToolTipText = "Use the descriptive name to maintain correlations rather than the file name." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "By default the file n" & _
    "ame is used for this purpose because it is usually unique."
        '
        'StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem
        '
        Me.StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem.Name = "StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem"
        Me.StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem.Size = New System.Drawing.Size(409, 22)
        Me.StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem.Text = "Stuff path into descriptive name and set override switch"
        '
        'UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem
        '
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpperGaussianLimit})
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.Name = "UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem"
        Me.UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem.Size = New System.Drawing.Size(409, 22)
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
        Me.LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem.Size = New System.Drawing.Size(409, 22)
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
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.Size = New System.Drawing.Size(409, 22)
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.Text = "Sensitivity-analysis scale factor"
        Me.SensitivityanalysisScaleFactorToolStripMenuItem.ToolTipText = "The parameter will be pertubed by this factor multiplied by the standard deviatio" & _
    "n of the distribution to determing the sensitivity."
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
        'MechanismName
        '
        Me.MechanismName.Location = New System.Drawing.Point(144, 234)
        Me.MechanismName.Margin = New System.Windows.Forms.Padding(2)
        Me.MechanismName.Name = "MechanismName"
        Me.MechanismName.Size = New System.Drawing.Size(104, 20)
        Me.MechanismName.TabIndex = 1
        Me.MechanismName.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.MechanismName, "This name is used to track and differentiate this parameter from other paramters, " & _
        "and preserve correlations between parameters.")
        Me.MechanismName.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DescriptiveName)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 26)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(314, 41)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Descriptive name"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, "A descriptive name for the model parameter." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This name can be set to override th" & _
        "e unique name used by the calculator to determine correlations." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 fo" & _
        "r help.")
        '
        'DescriptiveName
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DescriptiveName, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.DescriptiveName, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DescriptiveName.Location = New System.Drawing.Point(4, 17)
        Me.DescriptiveName.Margin = New System.Windows.Forms.Padding(2)
        Me.DescriptiveName.Name = "DescriptiveName"
        Me.HelpProvider1.SetShowHelp(Me.DescriptiveName, True)
        Me.DescriptiveName.Size = New System.Drawing.Size(306, 20)
        Me.DescriptiveName.TabIndex = 9
        Me.DescriptiveName.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.DescriptiveName, "A descriptive name for the model parameter." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Units)
        Me.GroupBox2.Controls.Add(Me.MechanismValue)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 72)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(314, 43)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Mean value of the model parameter"
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "The mean or expected value of the mechanism." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'Units
        '
        Me.Units.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.Units, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.Units, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Units.Items.AddRange(New Object() {"Unitless", "cm", "mm", "um", "GHz", "pF", "nH", "ohm", "mho", "pF/cm", "ns", "ps", "mV", "mA", "mW"})
        Me.Units.Location = New System.Drawing.Point(135, 16)
        Me.Units.Margin = New System.Windows.Forms.Padding(2)
        Me.Units.Name = "Units"
        Me.HelpProvider1.SetShowHelp(Me.Units, True)
        Me.Units.Size = New System.Drawing.Size(175, 21)
        Me.Units.TabIndex = 2
        Me.Units.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.Units, "The units for this parameter." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'MechanismValue
        '
        Me.HelpProvider1.SetHelpKeyword(Me.MechanismValue, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.MechanismValue, System.Windows.Forms.HelpNavigator.TopicId)
        Me.MechanismValue.Location = New System.Drawing.Point(4, 17)
        Me.MechanismValue.Margin = New System.Windows.Forms.Padding(2)
        Me.MechanismValue.Name = "MechanismValue"
        Me.HelpProvider1.SetShowHelp(Me.MechanismValue, True)
        Me.MechanismValue.Size = New System.Drawing.Size(127, 20)
        Me.MechanismValue.TabIndex = 0
        Me.MechanismValue.Tag = "MenuItem"
        Me.MechanismValue.Text = "0"
        Me.ToolTip1.SetToolTip(Me.MechanismValue, "The mean or expected value of the parameter" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.dof)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.DistributionType)
        Me.GroupBox3.Controls.Add(Me.DistributionLimits)
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox3, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox3, System.Windows.Forms.HelpNavigator.TopicId)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 120)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, True)
        Me.GroupBox3.Size = New System.Drawing.Size(314, 69)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Probability-distribution limits for the parameter"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Probibility limits of the distribution in units selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.Label2, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.Label2, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label2.Location = New System.Drawing.Point(13, 44)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.HelpProvider1.SetShowHelp(Me.Label2, True)
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Degrees of freedom"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'dof
        '
        Me.HelpProvider1.SetHelpKeyword(Me.dof, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.dof, System.Windows.Forms.HelpNavigator.TopicId)
        Me.dof.Location = New System.Drawing.Point(117, 41)
        Me.dof.Margin = New System.Windows.Forms.Padding(2)
        Me.dof.Name = "dof"
        Me.HelpProvider1.SetShowHelp(Me.dof, True)
        Me.dof.Size = New System.Drawing.Size(193, 20)
        Me.dof.TabIndex = 7
        Me.dof.Tag = "MenuItem"
        Me.dof.Text = "Infinite"
        Me.ToolTip1.SetToolTip(Me.dof, resources.GetString("dof.ToolTip"))
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.Label1, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.Label1, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Label1.Location = New System.Drawing.Point(8, 17)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.HelpProvider1.SetShowHelp(Me.Label1, True)
        Me.Label1.Size = New System.Drawing.Size(21, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "+/-"
        Me.ToolTip1.SetToolTip(Me.Label1, "Probibility limits of the distribution in units selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'DistributionType
        '
        Me.DistributionType.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.DistributionType, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.DistributionType, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DistributionType.Items.AddRange(New Object() {"Rectangular", "Arc-sine", "Bernoulli (binary)", "Gaussian", "2-D Uniform-Distribution Radius", "2-D Gaussian-Distribution Radius"})
        Me.DistributionType.Location = New System.Drawing.Point(117, 16)
        Me.DistributionType.Margin = New System.Windows.Forms.Padding(2)
        Me.DistributionType.Name = "DistributionType"
        Me.HelpProvider1.SetShowHelp(Me.DistributionType, True)
        Me.DistributionType.Size = New System.Drawing.Size(193, 21)
        Me.DistributionType.TabIndex = 1
        Me.DistributionType.Tag = "MenuItem"
        Me.ToolTip1.SetToolTip(Me.DistributionType, "The type of distribution." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'DistributionLimits
        '
        Me.HelpProvider1.SetHelpKeyword(Me.DistributionLimits, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.DistributionLimits, System.Windows.Forms.HelpNavigator.TopicId)
        Me.DistributionLimits.Location = New System.Drawing.Point(31, 17)
        Me.DistributionLimits.Margin = New System.Windows.Forms.Padding(2)
        Me.DistributionLimits.Name = "DistributionLimits"
        Me.HelpProvider1.SetShowHelp(Me.DistributionLimits, True)
        Me.DistributionLimits.Size = New System.Drawing.Size(82, 20)
        Me.DistributionLimits.TabIndex = 0
        Me.DistributionLimits.Tag = "MenuItem"
        Me.DistributionLimits.Text = "0"
        Me.ToolTip1.SetToolTip(Me.DistributionLimits, "Probibility limits of the distribution in units selected above." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'StandardUncertainty
        '
        Me.StandardUncertainty.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.StandardUncertainty, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.StandardUncertainty, System.Windows.Forms.HelpNavigator.TopicId)
        Me.StandardUncertainty.Location = New System.Drawing.Point(7, 194)
        Me.StandardUncertainty.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.StandardUncertainty.Name = "StandardUncertainty"
        Me.HelpProvider1.SetShowHelp(Me.StandardUncertainty, True)
        Me.StandardUncertainty.Size = New System.Drawing.Size(117, 13)
        Me.StandardUncertainty.TabIndex = 6
        Me.StandardUncertainty.Tag = "MenuItem"
        Me.StandardUncertainty.Text = "Standard uncertainty: 0"
        Me.ToolTip1.SetToolTip(Me.StandardUncertainty, "The standard uncertainty of the distribution" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        '
        'AllowCalAlgToVary
        '
        Me.AllowCalAlgToVary.AutoSize = True
        Me.HelpProvider1.SetHelpKeyword(Me.AllowCalAlgToVary, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.AllowCalAlgToVary, System.Windows.Forms.HelpNavigator.TopicId)
        Me.AllowCalAlgToVary.Location = New System.Drawing.Point(9, 228)
        Me.AllowCalAlgToVary.Margin = New System.Windows.Forms.Padding(2)
        Me.AllowCalAlgToVary.Name = "AllowCalAlgToVary"
        Me.HelpProvider1.SetShowHelp(Me.AllowCalAlgToVary, True)
        Me.AllowCalAlgToVary.Size = New System.Drawing.Size(210, 17)
        Me.AllowCalAlgToVary.TabIndex = 8
        Me.AllowCalAlgToVary.Tag = "MenuItem"
        Me.AllowCalAlgToVary.Text = "Ask calibration algorithm to optimize me"
        Me.ToolTip1.SetToolTip(Me.AllowCalAlgToVary, "Checking this box removes it from the list of parameters to be varied and allows t" & _
        "he solution algorithm to optimize the parameter if it can do so." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1" & _
        " for help.")
        Me.AllowCalAlgToVary.UseVisualStyleBackColor = True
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
        Me.HelpProvider1.SetHelpKeyword(Me.MakeMeRandom, "12")
        Me.HelpProvider1.SetHelpNavigator(Me.MakeMeRandom, System.Windows.Forms.HelpNavigator.TopicId)
        Me.MakeMeRandom.Location = New System.Drawing.Point(9, 210)
        Me.MakeMeRandom.Margin = New System.Windows.Forms.Padding(2)
        Me.MakeMeRandom.Name = "MakeMeRandom"
        Me.HelpProvider1.SetShowHelp(Me.MakeMeRandom, True)
        Me.MakeMeRandom.Size = New System.Drawing.Size(250, 17)
        Me.MakeMeRandom.TabIndex = 9
        Me.MakeMeRandom.Tag = "MenuItem"
        Me.MakeMeRandom.Text = "Parameter varies randomly between calibrations"
        Me.ToolTip1.SetToolTip(Me.MakeMeRandom, "Check this box to treat this parameter as randomly changing from calibration to c" & _
        "alibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Press F1 for help.")
        Me.MakeMeRandom.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "mech"
        '
        'Parameter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(334, 249)
        Me.Controls.Add(Me.MakeMeRandom)
        Me.Controls.Add(Me.AllowCalAlgToVary)
        Me.Controls.Add(Me.StandardUncertainty)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.MechanismName)
        Me.HelpProvider1.SetHelpKeyword(Me, "12")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(350, 288)
        Me.MinimumSize = New System.Drawing.Size(350, 288)
        Me.Name = "Parameter"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "Parameter"
        Me.ToolTip1.SetToolTip(Me, "Press F1 for help.")
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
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
    Friend WithEvents MechanismName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MechanismValue As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DistributionLimits As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DistributionType As System.Windows.Forms.ComboBox
    Friend WithEvents StandardUncertainty As System.Windows.Forms.Label
    Friend WithEvents AllowCalAlgToVary As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Units As System.Windows.Forms.ComboBox
    Friend WithEvents DescriptiveName As System.Windows.Forms.TextBox
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OverrideUniqueName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MakeMeRandom As System.Windows.Forms.CheckBox
    Friend WithEvents UpperGaussiandistribuitionTruncationLimitsigmaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpperGaussianLimit As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LowerGaussiandistribuitionTruncationLimitpositiveSigmaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LowerGaussianLimit As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SensitivityanalysisScaleFactorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SensitivityAnalysisScaleFactor As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents StuffPathIntoDescriptiveNameAndSetOverrideSwitchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dof As System.Windows.Forms.TextBox

End Class
