Partial Class Form1
  Inherits System.Windows.Forms.Form

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
    Me.PictureStandard = New System.Windows.Forms.PictureBox()
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
    Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
    Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ResultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.TransistorSParametersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.S11ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.S21ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.S12ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.S22ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.S22UncertaintyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.TransistorGainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.MasonsUnilateralGainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CurrentGainH21ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.MaximumStableGainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.MaximumAvailableGainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SummaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SaveToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.TransistorSParametersToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.SummaryToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.PointbypointUncertaintyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.TransistorGainToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.SummaryToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
    Me.PointbypointUncertaintyToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.SolutionVectorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SolutionVectorToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.JsigmaMatricesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CovarianceMatricesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.EverythingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CombineSoutionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CovarianceMatrixToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.TextFormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.BinaryFormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
    Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
    Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
    Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
    Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
    Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
    Me.ButtonTotalBrowse = New System.Windows.Forms.Button()
    Me.ComboBoxTotal = New System.Windows.Forms.ComboBox()
    Me.PictureBox_TotalStop = New System.Windows.Forms.PictureBox()
    Me.LabelTotal_S = New System.Windows.Forms.Label()
    Me.LabelTotal_TotalS = New System.Windows.Forms.Label()
    Me.LabelTotal_SolVectDUT = New System.Windows.Forms.Label()
    Me.LabelTotal_Gardaren2PortDir = New System.Windows.Forms.Label()
    Me.LabelTotal_JSigmaMatrix = New System.Windows.Forms.Label()
    Me.LabelTotal_CovMatDUT = New System.Windows.Forms.Label()
    Me.LabelTotal_JSigmaBDMat = New System.Windows.Forms.Label()
    Me.PictureBox_TotalGo = New System.Windows.Forms.PictureBox()
    Me.TextBoxTotal_SDUTPert = New System.Windows.Forms.TextBox()
    Me.ButtonEmbedBrowse = New System.Windows.Forms.Button()
    Me.ComboBoxEmbedNetwork = New System.Windows.Forms.ComboBox()
    Me.PictureEmbedStop = New System.Windows.Forms.PictureBox()
    Me.PictureEmbedGo = New System.Windows.Forms.PictureBox()
    Me.LabelEmbed_SolVect = New System.Windows.Forms.Label()
    Me.LabelEmbed_SP1 = New System.Windows.Forms.Label()
    Me.LabelEmbed_Gardaren2PortDir = New System.Windows.Forms.Label()
    Me.LabelEmbed_CircuitSim = New System.Windows.Forms.Label()
    Me.LabelEmbed_CovMat = New System.Windows.Forms.Label()
    Me.LabelEmbed_Plain_IsolationOutside = New System.Windows.Forms.Label()
    Me.LabelEmbed_GardarenIsolationOutside = New System.Windows.Forms.Label()
    Me.LabelEmbed_Plain_IsolationInside = New System.Windows.Forms.Label()
    Me.TextBoxEmbed_CircuitSimPert = New System.Windows.Forms.TextBox()
    Me.LabelEmbed_SP2 = New System.Windows.Forms.Label()
    Me.LabelEmbed_GardarenIsolationInside = New System.Windows.Forms.Label()
    Me.PictureTrans_Embed = New System.Windows.Forms.PictureBox()
    Me.PictureTrans = New System.Windows.Forms.PictureBox()
    Me.PictureEmbed = New System.Windows.Forms.PictureBox()
    Me.ButtonCalculate = New System.Windows.Forms.Button()
    Me.ButtonSwitchIso = New System.Windows.Forms.Button()
    Me.LabelEmbed_IsolationTerms = New System.Windows.Forms.Label()
    Me.LabelEmbed_SwitchTerms = New System.Windows.Forms.Label()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.TabPage1 = New System.Windows.Forms.TabPage()
    Me.Label_Pads = New System.Windows.Forms.Label()
    Me.CheckInteriorModel = New System.Windows.Forms.CheckBox()
    Me.LabelBoxEmbed_CircuitSimPert = New System.Windows.Forms.Label()
    Me.TextEmbed_SP1 = New System.Windows.Forms.TextBox()
    Me.TextEmbed_Plain_IsolationInside = New System.Windows.Forms.TextBox()
    Me.TextEmbed_CircuitSim = New System.Windows.Forms.TextBox()
    Me.TextEmbed_Gardaren2PortDir = New System.Windows.Forms.TextBox()
    Me.TextEmbed_Plain_IsolationOutside = New System.Windows.Forms.TextBox()
    Me.TextEmbed_GardarenIsolationInside = New System.Windows.Forms.TextBox()
    Me.TextEmbed_Pads = New System.Windows.Forms.TextBox()
    Me.TextEmbed_SolVect = New System.Windows.Forms.TextBox()
    Me.TextEmbed_CovMat = New System.Windows.Forms.TextBox()
    Me.TextEmbed_SP2 = New System.Windows.Forms.TextBox()
    Me.TextEmbed_GardarenIsolationOutside = New System.Windows.Forms.TextBox()
    Me.TabPage2 = New System.Windows.Forms.TabPage()
    Me.AddPertrubed = New System.Windows.Forms.Button()
    Me.SaveInEmbedDir = New System.Windows.Forms.CheckBox()
    Me.LabelBoxTotal_SDUTPert = New System.Windows.Forms.Label()
    Me.TextTotal_SolVectDUT = New System.Windows.Forms.TextBox()
    Me.TextTotal_Gardaren2PortDir = New System.Windows.Forms.TextBox()
    Me.TextTotal_TotalS = New System.Windows.Forms.TextBox()
    Me.TextTotal_JSigmaBDMat = New System.Windows.Forms.TextBox()
    Me.TextTotal_S = New System.Windows.Forms.TextBox()
    Me.TextTotal_CovMatDUT = New System.Windows.Forms.TextBox()
    Me.TextTotal_JSigmaMatrix = New System.Windows.Forms.TextBox()
    Me.TabPage3 = New System.Windows.Forms.TabPage()
    Me.ComboBoxSwitch = New System.Windows.Forms.ComboBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.TextEmbed_IsolationTerms = New System.Windows.Forms.TextBox()
    Me.TextEmbed_SwitchTerms = New System.Windows.Forms.TextBox()
    Me.PictureBoxSwitchStop = New System.Windows.Forms.PictureBox()
    Me.PictureBoxSwitchGo = New System.Windows.Forms.PictureBox()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    CType(Me.PictureStandard, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.MenuStrip1.SuspendLayout()
    Me.StatusStrip1.SuspendLayout()
    CType(Me.PictureBox_TotalStop, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureBox_TotalGo, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureEmbedStop, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureEmbedGo, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureTrans_Embed, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureTrans, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureEmbed, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TabControl1.SuspendLayout()
    Me.TabPage1.SuspendLayout()
    Me.TabPage2.SuspendLayout()
    Me.TabPage3.SuspendLayout()
    CType(Me.PictureBoxSwitchStop, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureBoxSwitchGo, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    'PictureStandard
    Me.PictureStandard.Image = CType(resources.GetObject("PictureStandard.Image"), System.Drawing.Image)
    Me.PictureStandard.Location = New System.Drawing.Point(12, 40)
    Me.PictureStandard.Name = "PictureStandard"
    Me.PictureStandard.Size = New System.Drawing.Size(630, 315)
    Me.PictureStandard.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureStandard.TabIndex = 1
    Me.PictureStandard.TabStop = False
    'MenuStrip1
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ResultsToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Size = New System.Drawing.Size(654, 24)
    Me.MenuStrip1.TabIndex = 2
    Me.MenuStrip1.Text = "MenuStrip1"
    'FileToolStripMenuItem
    Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.toolStripSeparator, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.toolStripSeparator1, Me.ExitToolStripMenuItem})
    Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
    Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
    Me.FileToolStripMenuItem.Text = "&File"
    'NewToolStripMenuItem
    Me.NewToolStripMenuItem.Image = CType(resources.GetObject("NewToolStripMenuItem.Image"), System.Drawing.Image)
    Me.NewToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
    Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
    Me.NewToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
    Me.NewToolStripMenuItem.Text = "&New"
    'OpenToolStripMenuItem
    Me.OpenToolStripMenuItem.Image = CType(resources.GetObject("OpenToolStripMenuItem.Image"), System.Drawing.Image)
    Me.OpenToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
    Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
    Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
    Me.OpenToolStripMenuItem.Text = "&Open"
    'toolStripSeparator
    Me.toolStripSeparator.Name = "toolStripSeparator"
    Me.toolStripSeparator.Size = New System.Drawing.Size(143, 6)
    'SaveToolStripMenuItem
    Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
    Me.SaveToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
    Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
    Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
    Me.SaveToolStripMenuItem.Text = "&Save"
    'SaveAsToolStripMenuItem
    Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
    Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
    Me.SaveAsToolStripMenuItem.Text = "Save &As"
    'toolStripSeparator1
    Me.toolStripSeparator1.Name = "toolStripSeparator1"
    Me.toolStripSeparator1.Size = New System.Drawing.Size(143, 6)
    'ExitToolStripMenuItem
    Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
    Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
    Me.ExitToolStripMenuItem.Text = "E&xit"
    'ResultsToolStripMenuItem
    Me.ResultsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewToolStripMenuItem, Me.SaveToolStripMenuItem1})
    Me.ResultsToolStripMenuItem.Name = "ResultsToolStripMenuItem"
    Me.ResultsToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
    Me.ResultsToolStripMenuItem.Text = "Results"
    'ViewToolStripMenuItem
    Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TransistorSParametersToolStripMenuItem, Me.TransistorGainToolStripMenuItem})
    Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
    Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
    Me.ViewToolStripMenuItem.Text = "View"
    'TransistorSParametersToolStripMenuItem
    Me.TransistorSParametersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.S11ToolStripMenuItem, Me.S21ToolStripMenuItem, Me.S12ToolStripMenuItem, Me.S22ToolStripMenuItem, Me.S22UncertaintyToolStripMenuItem})
    Me.TransistorSParametersToolStripMenuItem.Name = "TransistorSParametersToolStripMenuItem"
    Me.TransistorSParametersToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
    Me.TransistorSParametersToolStripMenuItem.Text = "DUT S-Parameters"
    'S11ToolStripMenuItem
    Me.S11ToolStripMenuItem.Name = "S11ToolStripMenuItem"
    Me.S11ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
    Me.S11ToolStripMenuItem.Text = "Summary"
    'S21ToolStripMenuItem
    Me.S21ToolStripMenuItem.Name = "S21ToolStripMenuItem"
    Me.S21ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
    Me.S21ToolStripMenuItem.Text = "S11 Uncertainty"
    'S12ToolStripMenuItem
    Me.S12ToolStripMenuItem.Name = "S12ToolStripMenuItem"
    Me.S12ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
    Me.S12ToolStripMenuItem.Text = "S21 Uncertainty"
    'S22ToolStripMenuItem
    Me.S22ToolStripMenuItem.Name = "S22ToolStripMenuItem"
    Me.S22ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
    Me.S22ToolStripMenuItem.Text = "S12 Uncertainty"
    'S22UncertaintyToolStripMenuItem
    Me.S22UncertaintyToolStripMenuItem.Name = "S22UncertaintyToolStripMenuItem"
    Me.S22UncertaintyToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
    Me.S22UncertaintyToolStripMenuItem.Text = "S22 Uncertainty"
    'TransistorGainToolStripMenuItem
    Me.TransistorGainToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MasonsUnilateralGainToolStripMenuItem, Me.CurrentGainH21ToolStripMenuItem, Me.MaximumStableGainToolStripMenuItem, Me.MaximumAvailableGainToolStripMenuItem, Me.SummaryToolStripMenuItem})
    Me.TransistorGainToolStripMenuItem.Name = "TransistorGainToolStripMenuItem"
    Me.TransistorGainToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
    Me.TransistorGainToolStripMenuItem.Text = "Transistor Gain"
    'MasonsUnilateralGainToolStripMenuItem
    Me.MasonsUnilateralGainToolStripMenuItem.Name = "MasonsUnilateralGainToolStripMenuItem"
    Me.MasonsUnilateralGainToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
    Me.MasonsUnilateralGainToolStripMenuItem.Text = "Mason's Unilateral Gain"
    'CurrentGainH21ToolStripMenuItem
    Me.CurrentGainH21ToolStripMenuItem.Name = "CurrentGainH21ToolStripMenuItem"
    Me.CurrentGainH21ToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
    Me.CurrentGainH21ToolStripMenuItem.Text = "Current Gain h21"
    'MaximumStableGainToolStripMenuItem
    Me.MaximumStableGainToolStripMenuItem.Name = "MaximumStableGainToolStripMenuItem"
    Me.MaximumStableGainToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
    Me.MaximumStableGainToolStripMenuItem.Text = "Maximum Stable Gain"
    'MaximumAvailableGainToolStripMenuItem
    Me.MaximumAvailableGainToolStripMenuItem.Name = "MaximumAvailableGainToolStripMenuItem"
    Me.MaximumAvailableGainToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
    Me.MaximumAvailableGainToolStripMenuItem.Text = "Maximum Available Gain"
    'SummaryToolStripMenuItem
    Me.SummaryToolStripMenuItem.Name = "SummaryToolStripMenuItem"
    Me.SummaryToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
    Me.SummaryToolStripMenuItem.Text = "Summary"
    'SaveToolStripMenuItem1
    Me.SaveToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TransistorSParametersToolStripMenuItem1, Me.TransistorGainToolStripMenuItem1, Me.SolutionVectorToolStripMenuItem, Me.EverythingToolStripMenuItem})
    Me.SaveToolStripMenuItem1.Name = "SaveToolStripMenuItem1"
    Me.SaveToolStripMenuItem1.Size = New System.Drawing.Size(99, 22)
    Me.SaveToolStripMenuItem1.Text = "Save"
    'TransistorSParametersToolStripMenuItem1
    Me.TransistorSParametersToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SummaryToolStripMenuItem1, Me.PointbypointUncertaintyToolStripMenuItem})
    Me.TransistorSParametersToolStripMenuItem1.Name = "TransistorSParametersToolStripMenuItem1"
    Me.TransistorSParametersToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
    Me.TransistorSParametersToolStripMenuItem1.Text = "DUT S-Parameters"
    'SummaryToolStripMenuItem1
    Me.SummaryToolStripMenuItem1.Name = "SummaryToolStripMenuItem1"
    Me.SummaryToolStripMenuItem1.Size = New System.Drawing.Size(216, 22)
    Me.SummaryToolStripMenuItem1.Text = "S-parameters"
    'PointbypointUncertaintyToolStripMenuItem
    Me.PointbypointUncertaintyToolStripMenuItem.Name = "PointbypointUncertaintyToolStripMenuItem"
    Me.PointbypointUncertaintyToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
    Me.PointbypointUncertaintyToolStripMenuItem.Text = "Point-by-point uncertainty"
    'TransistorGainToolStripMenuItem1
    Me.TransistorGainToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SummaryToolStripMenuItem2, Me.PointbypointUncertaintyToolStripMenuItem1})
    Me.TransistorGainToolStripMenuItem1.Name = "TransistorGainToolStripMenuItem1"
    Me.TransistorGainToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
    Me.TransistorGainToolStripMenuItem1.Text = "Transistor Gain"
    'SummaryToolStripMenuItem2
    Me.SummaryToolStripMenuItem2.Name = "SummaryToolStripMenuItem2"
    Me.SummaryToolStripMenuItem2.Size = New System.Drawing.Size(216, 22)
    Me.SummaryToolStripMenuItem2.Text = "Summary"
    'PointbypointUncertaintyToolStripMenuItem1
    Me.PointbypointUncertaintyToolStripMenuItem1.Name = "PointbypointUncertaintyToolStripMenuItem1"
    Me.PointbypointUncertaintyToolStripMenuItem1.Size = New System.Drawing.Size(216, 22)
    Me.PointbypointUncertaintyToolStripMenuItem1.Text = "Point-by-point uncertainty"
    'SolutionVectorToolStripMenuItem
    Me.SolutionVectorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SolutionVectorToolStripMenuItem1, Me.JsigmaMatricesToolStripMenuItem, Me.CovarianceMatricesToolStripMenuItem})
    Me.SolutionVectorToolStripMenuItem.Name = "SolutionVectorToolStripMenuItem"
    Me.SolutionVectorToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
    Me.SolutionVectorToolStripMenuItem.Text = "Solution Vector"
    'SolutionVectorToolStripMenuItem1
    Me.SolutionVectorToolStripMenuItem1.Name = "SolutionVectorToolStripMenuItem1"
    Me.SolutionVectorToolStripMenuItem1.Size = New System.Drawing.Size(181, 22)
    Me.SolutionVectorToolStripMenuItem1.Text = "Solution vector"
    'JsigmaMatricesToolStripMenuItem
    Me.JsigmaMatricesToolStripMenuItem.Name = "JsigmaMatricesToolStripMenuItem"
    Me.JsigmaMatricesToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
    Me.JsigmaMatricesToolStripMenuItem.Text = "Jsigma matrices"
    'CovarianceMatricesToolStripMenuItem
    Me.CovarianceMatricesToolStripMenuItem.Name = "CovarianceMatricesToolStripMenuItem"
    Me.CovarianceMatricesToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
    Me.CovarianceMatricesToolStripMenuItem.Text = "Covariance matrices"
    'EverythingToolStripMenuItem
    Me.EverythingToolStripMenuItem.Name = "EverythingToolStripMenuItem"
    Me.EverythingToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
    Me.EverythingToolStripMenuItem.Text = "Everything"
    'ToolsToolStripMenuItem
    Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CombineSoutionsToolStripMenuItem, Me.CovarianceMatrixToolStripMenuItem})
    Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
    Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
    Me.ToolsToolStripMenuItem.Text = "Tools"
    'CombineSoutionsToolStripMenuItem
    Me.CombineSoutionsToolStripMenuItem.Name = "CombineSoutionsToolStripMenuItem"
    Me.CombineSoutionsToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
    Me.CombineSoutionsToolStripMenuItem.Text = "Combine Solutions"
    'CovarianceMatrixToolStripMenuItem
    Me.CovarianceMatrixToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TextFormatToolStripMenuItem, Me.BinaryFormatToolStripMenuItem})
    Me.CovarianceMatrixToolStripMenuItem.Name = "CovarianceMatrixToolStripMenuItem"
    Me.CovarianceMatrixToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
    Me.CovarianceMatrixToolStripMenuItem.Text = "Covariance Matrix"
    'TextFormatToolStripMenuItem
    Me.TextFormatToolStripMenuItem.Name = "TextFormatToolStripMenuItem"
    Me.TextFormatToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
    Me.TextFormatToolStripMenuItem.Text = "Text Format"
    'BinaryFormatToolStripMenuItem
    Me.BinaryFormatToolStripMenuItem.Name = "BinaryFormatToolStripMenuItem"
    Me.BinaryFormatToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
    Me.BinaryFormatToolStripMenuItem.Text = "Binary Format"
    'HelpToolStripMenuItem
    Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.toolStripSeparator5, Me.AboutToolStripMenuItem})
    Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
    Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
    Me.HelpToolStripMenuItem.Text = "&Help"
    'ContentsToolStripMenuItem
    Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
    Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
    Me.ContentsToolStripMenuItem.Text = "Help"
    'toolStripSeparator5
    Me.toolStripSeparator5.Name = "toolStripSeparator5"
    Me.toolStripSeparator5.Size = New System.Drawing.Size(113, 6)
    'AboutToolStripMenuItem
    Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
    Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
    Me.AboutToolStripMenuItem.Text = "&About..."
    'StatusStrip1
    Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
    Me.StatusStrip1.Location = New System.Drawing.Point(0, 679)
    Me.StatusStrip1.Name = "StatusStrip1"
    Me.StatusStrip1.Size = New System.Drawing.Size(654, 22)
    Me.StatusStrip1.TabIndex = 3
    Me.StatusStrip1.Text = "StatusStrip1"
    'ToolStripProgressBar1
    Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
    Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
    'ToolStripStatusLabel1
    Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
    Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(121, 17)
    Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
    'OpenFileDialog1
    Me.OpenFileDialog1.FileName = "OpenFileDialog1"
    'ButtonTotalBrowse
    Me.ButtonTotalBrowse.Location = New System.Drawing.Point(565, 213)
    Me.ButtonTotalBrowse.Name = "ButtonTotalBrowse"
    Me.ButtonTotalBrowse.Size = New System.Drawing.Size(51, 21)
    Me.ButtonTotalBrowse.TabIndex = 5
    Me.ButtonTotalBrowse.Text = "Browse"
    Me.ButtonTotalBrowse.UseVisualStyleBackColor = True
    'ComboBoxTotal
    Me.ComboBoxTotal.FormattingEnabled = True
    Me.ComboBoxTotal.Items.AddRange(New Object() {"Uncorrected scattering parameters of the total network", "Previously calibrated TransistorCal scattering parameters with JSigma matrices.", "Scattering parameters with index file to full J-sigma solutions."})
    Me.ComboBoxTotal.Location = New System.Drawing.Point(6, 7)
    Me.ComboBoxTotal.Name = "ComboBoxTotal"
    Me.ComboBoxTotal.Size = New System.Drawing.Size(544, 21)
    Me.ComboBoxTotal.TabIndex = 0
    Me.ComboBoxTotal.Tag = "MenuItem"
    'PictureBox_TotalStop
    Me.PictureBox_TotalStop.Image = CType(resources.GetObject("PictureBox_TotalStop.Image"), System.Drawing.Image)
    Me.PictureBox_TotalStop.Location = New System.Drawing.Point(565, 6)
    Me.PictureBox_TotalStop.Name = "PictureBox_TotalStop"
    Me.PictureBox_TotalStop.Size = New System.Drawing.Size(51, 93)
    Me.PictureBox_TotalStop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureBox_TotalStop.TabIndex = 4
    Me.PictureBox_TotalStop.TabStop = False
    'LabelTotal_S
    Me.LabelTotal_S.AutoSize = True
    Me.LabelTotal_S.Location = New System.Drawing.Point(6, 31)
    Me.LabelTotal_S.Name = "LabelTotal_S"
    Me.LabelTotal_S.Size = New System.Drawing.Size(110, 13)
    Me.LabelTotal_S.TabIndex = 16
    Me.LabelTotal_S.Tag = "MenuItem"
    Me.LabelTotal_S.Text = "Scattering parameters"
    'LabelTotal_TotalS
    Me.LabelTotal_TotalS.AutoSize = True
    Me.LabelTotal_TotalS.Location = New System.Drawing.Point(6, 31)
    Me.LabelTotal_TotalS.Name = "LabelTotal_TotalS"
    Me.LabelTotal_TotalS.Size = New System.Drawing.Size(110, 13)
    Me.LabelTotal_TotalS.TabIndex = 17
    Me.LabelTotal_TotalS.Tag = "MenuItem"
    Me.LabelTotal_TotalS.Text = "Scattering parameters"
    'LabelTotal_SolVectDUT
    Me.LabelTotal_SolVectDUT.AutoSize = True
    Me.LabelTotal_SolVectDUT.Location = New System.Drawing.Point(6, 31)
    Me.LabelTotal_SolVectDUT.Name = "LabelTotal_SolVectDUT"
    Me.LabelTotal_SolVectDUT.Size = New System.Drawing.Size(78, 13)
    Me.LabelTotal_SolVectDUT.TabIndex = 14
    Me.LabelTotal_SolVectDUT.Tag = "MenuItem"
    Me.LabelTotal_SolVectDUT.Text = "Solution vector"
    'LabelTotal_Gardaren2PortDir
    Me.LabelTotal_Gardaren2PortDir.AutoSize = True
    Me.LabelTotal_Gardaren2PortDir.Location = New System.Drawing.Point(6, 31)
    Me.LabelTotal_Gardaren2PortDir.Name = "LabelTotal_Gardaren2PortDir"
    Me.LabelTotal_Gardaren2PortDir.Size = New System.Drawing.Size(145, 13)
    Me.LabelTotal_Gardaren2PortDir.TabIndex = 13
    Me.LabelTotal_Gardaren2PortDir.Tag = "MenuItem"
    Me.LabelTotal_Gardaren2PortDir.Text = "Directory with 2-port solutions"
    'LabelTotal_JSigmaMatrix
    Me.LabelTotal_JSigmaMatrix.AutoSize = True
    Me.LabelTotal_JSigmaMatrix.Location = New System.Drawing.Point(6, 73)
    Me.LabelTotal_JSigmaMatrix.Name = "LabelTotal_JSigmaMatrix"
    Me.LabelTotal_JSigmaMatrix.Size = New System.Drawing.Size(75, 13)
    Me.LabelTotal_JSigmaMatrix.TabIndex = 18
    Me.LabelTotal_JSigmaMatrix.Tag = "MenuItem"
    Me.LabelTotal_JSigmaMatrix.Text = "J Sigma Matrix"
    Me.ToolTip1.SetToolTip(Me.LabelTotal_JSigmaMatrix, "The J-Sigma matrix with the measurement errors of the transistor and embedding ne" & _
        "twork.")
    'LabelTotal_CovMatDUT
    Me.LabelTotal_CovMatDUT.AutoSize = True
    Me.LabelTotal_CovMatDUT.Location = New System.Drawing.Point(6, 73)
    Me.LabelTotal_CovMatDUT.Name = "LabelTotal_CovMatDUT"
    Me.LabelTotal_CovMatDUT.Size = New System.Drawing.Size(91, 13)
    Me.LabelTotal_CovMatDUT.TabIndex = 15
    Me.LabelTotal_CovMatDUT.Tag = "MenuItem"
    Me.LabelTotal_CovMatDUT.Text = "Covariance matrix"
    'LabelTotal_JSigmaBDMat
    Me.LabelTotal_JSigmaBDMat.AutoSize = True
    Me.LabelTotal_JSigmaBDMat.Location = New System.Drawing.Point(6, 112)
    Me.LabelTotal_JSigmaBDMat.Name = "LabelTotal_JSigmaBDMat"
    Me.LabelTotal_JSigmaBDMat.Size = New System.Drawing.Size(147, 13)
    Me.LabelTotal_JSigmaBDMat.TabIndex = 19
    Me.LabelTotal_JSigmaBDMat.Tag = "MenuItem"
    Me.LabelTotal_JSigmaBDMat.Text = "Block-diagonal J Sigma matrix"
    'PictureBox_TotalGo
    Me.PictureBox_TotalGo.Image = CType(resources.GetObject("PictureBox_TotalGo.Image"), System.Drawing.Image)
    Me.PictureBox_TotalGo.Location = New System.Drawing.Point(565, 6)
    Me.PictureBox_TotalGo.Name = "PictureBox_TotalGo"
    Me.PictureBox_TotalGo.Size = New System.Drawing.Size(51, 93)
    Me.PictureBox_TotalGo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureBox_TotalGo.TabIndex = 3
    Me.PictureBox_TotalGo.TabStop = False
    'TextBoxTotal_SDUTPert
    Me.TextBoxTotal_SDUTPert.Location = New System.Drawing.Point(6, 128)
    Me.TextBoxTotal_SDUTPert.Multiline = True
    Me.TextBoxTotal_SDUTPert.Name = "TextBoxTotal_SDUTPert"
    Me.TextBoxTotal_SDUTPert.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.TextBoxTotal_SDUTPert.Size = New System.Drawing.Size(544, 79)
    Me.TextBoxTotal_SDUTPert.TabIndex = 20
    Me.TextBoxTotal_SDUTPert.Tag = "MenuItem"
    Me.TextBoxTotal_SDUTPert.Text = "TextBoxTotal_SDUTPert"
    Me.TextBoxTotal_SDUTPert.WordWrap = False
    'ButtonEmbedBrowse
    Me.ButtonEmbedBrowse.Location = New System.Drawing.Point(565, 213)
    Me.ButtonEmbedBrowse.Name = "ButtonEmbedBrowse"
    Me.ButtonEmbedBrowse.Size = New System.Drawing.Size(51, 21)
    Me.ButtonEmbedBrowse.TabIndex = 4
    Me.ButtonEmbedBrowse.Text = "Browse"
    Me.ButtonEmbedBrowse.UseVisualStyleBackColor = True
    'ComboBoxEmbedNetwork
    Me.ComboBoxEmbedNetwork.FormattingEnabled = True
    Me.ComboBoxEmbedNetwork.Items.AddRange(New Object() {"Two two-port error boxes.", "Solution vector and covariance matrices from StatistiCAL Plus.", "Two two-port error boxes with perturbed values.", "Four-port embedding network with perturbed values from circuit simulator.", "Y-parameter de-embedding method."})
    Me.ComboBoxEmbedNetwork.Location = New System.Drawing.Point(6, 7)
    Me.ComboBoxEmbedNetwork.Name = "ComboBoxEmbedNetwork"
    Me.ComboBoxEmbedNetwork.Size = New System.Drawing.Size(544, 21)
    Me.ComboBoxEmbedNetwork.TabIndex = 0
    Me.ComboBoxEmbedNetwork.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.ComboBoxEmbedNetwork, "Choose the format for the embedding network or error boxes.")
    'PictureEmbedStop
    Me.PictureEmbedStop.Image = CType(resources.GetObject("PictureEmbedStop.Image"), System.Drawing.Image)
    Me.PictureEmbedStop.Location = New System.Drawing.Point(565, 6)
    Me.PictureEmbedStop.Name = "PictureEmbedStop"
    Me.PictureEmbedStop.Size = New System.Drawing.Size(51, 93)
    Me.PictureEmbedStop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureEmbedStop.TabIndex = 3
    Me.PictureEmbedStop.TabStop = False
    'PictureEmbedGo
    Me.PictureEmbedGo.Image = CType(resources.GetObject("PictureEmbedGo.Image"), System.Drawing.Image)
    Me.PictureEmbedGo.Location = New System.Drawing.Point(565, 6)
    Me.PictureEmbedGo.Name = "PictureEmbedGo"
    Me.PictureEmbedGo.Size = New System.Drawing.Size(51, 93)
    Me.PictureEmbedGo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureEmbedGo.TabIndex = 2
    Me.PictureEmbedGo.TabStop = False
    'LabelEmbed_SolVect
    Me.LabelEmbed_SolVect.AutoSize = True
    Me.LabelEmbed_SolVect.Location = New System.Drawing.Point(6, 31)
    Me.LabelEmbed_SolVect.Name = "LabelEmbed_SolVect"
    Me.LabelEmbed_SolVect.Size = New System.Drawing.Size(78, 13)
    Me.LabelEmbed_SolVect.TabIndex = 7
    Me.LabelEmbed_SolVect.Tag = "MenuItem"
    Me.LabelEmbed_SolVect.Text = "Solution vector"
    'LabelEmbed_SP1
    Me.LabelEmbed_SP1.AutoSize = True
    Me.LabelEmbed_SP1.Location = New System.Drawing.Point(6, 31)
    Me.LabelEmbed_SP1.Name = "LabelEmbed_SP1"
    Me.LabelEmbed_SP1.Size = New System.Drawing.Size(139, 13)
    Me.LabelEmbed_SP1.TabIndex = 1
    Me.LabelEmbed_SP1.Tag = "MenuItem"
    Me.LabelEmbed_SP1.Text = "Port 1 scattering parameters"
    'LabelEmbed_Gardaren2PortDir
    Me.LabelEmbed_Gardaren2PortDir.AutoSize = True
    Me.LabelEmbed_Gardaren2PortDir.Location = New System.Drawing.Point(6, 31)
    Me.LabelEmbed_Gardaren2PortDir.Name = "LabelEmbed_Gardaren2PortDir"
    Me.LabelEmbed_Gardaren2PortDir.Size = New System.Drawing.Size(154, 13)
    Me.LabelEmbed_Gardaren2PortDir.TabIndex = 12
    Me.LabelEmbed_Gardaren2PortDir.Tag = "MenuItem"
    Me.LabelEmbed_Gardaren2PortDir.Text = "Directory with pertrubed 2-ports"
    'LabelEmbed_CircuitSim
    Me.LabelEmbed_CircuitSim.AutoSize = True
    Me.LabelEmbed_CircuitSim.Location = New System.Drawing.Point(6, 31)
    Me.LabelEmbed_CircuitSim.Name = "LabelEmbed_CircuitSim"
    Me.LabelEmbed_CircuitSim.Size = New System.Drawing.Size(168, 13)
    Me.LabelEmbed_CircuitSim.TabIndex = 10
    Me.LabelEmbed_CircuitSim.Tag = "MenuItem"
    Me.LabelEmbed_CircuitSim.Text = "Four-port circuit simulation solution"
    'LabelEmbed_CovMat
    Me.LabelEmbed_CovMat.AutoSize = True
    Me.LabelEmbed_CovMat.Location = New System.Drawing.Point(6, 73)
    Me.LabelEmbed_CovMat.Name = "LabelEmbed_CovMat"
    Me.LabelEmbed_CovMat.Size = New System.Drawing.Size(91, 13)
    Me.LabelEmbed_CovMat.TabIndex = 8
    Me.LabelEmbed_CovMat.Tag = "MenuItem"
    Me.LabelEmbed_CovMat.Text = "Covariance matrix"
    'LabelEmbed_Plain_IsolationOutside
    Me.LabelEmbed_Plain_IsolationOutside.AutoSize = True
    Me.LabelEmbed_Plain_IsolationOutside.Location = New System.Drawing.Point(6, 112)
    Me.LabelEmbed_Plain_IsolationOutside.Name = "LabelEmbed_Plain_IsolationOutside"
    Me.LabelEmbed_Plain_IsolationOutside.Size = New System.Drawing.Size(84, 13)
    Me.LabelEmbed_Plain_IsolationOutside.TabIndex = 16
    Me.LabelEmbed_Plain_IsolationOutside.Tag = "MenuItem"
    Me.LabelEmbed_Plain_IsolationOutside.Text = "Outside isolation"
    'LabelEmbed_GardarenIsolationOutside
    Me.LabelEmbed_GardarenIsolationOutside.AutoSize = True
    Me.LabelEmbed_GardarenIsolationOutside.Location = New System.Drawing.Point(6, 73)
    Me.LabelEmbed_GardarenIsolationOutside.Name = "LabelEmbed_GardarenIsolationOutside"
    Me.LabelEmbed_GardarenIsolationOutside.Size = New System.Drawing.Size(84, 13)
    Me.LabelEmbed_GardarenIsolationOutside.TabIndex = 13
    Me.LabelEmbed_GardarenIsolationOutside.Tag = "MenuItem"
    Me.LabelEmbed_GardarenIsolationOutside.Text = "Outside isolation"
    'LabelEmbed_Plain_IsolationInside
    Me.LabelEmbed_Plain_IsolationInside.AutoSize = True
    Me.LabelEmbed_Plain_IsolationInside.Location = New System.Drawing.Point(6, 153)
    Me.LabelEmbed_Plain_IsolationInside.Name = "LabelEmbed_Plain_IsolationInside"
    Me.LabelEmbed_Plain_IsolationInside.Size = New System.Drawing.Size(76, 13)
    Me.LabelEmbed_Plain_IsolationInside.TabIndex = 17
    Me.LabelEmbed_Plain_IsolationInside.Tag = "MenuItem"
    Me.LabelEmbed_Plain_IsolationInside.Text = "Inside isolation"
    'TextBoxEmbed_CircuitSimPert
    Me.TextBoxEmbed_CircuitSimPert.Location = New System.Drawing.Point(6, 89)
    Me.TextBoxEmbed_CircuitSimPert.Multiline = True
    Me.TextBoxEmbed_CircuitSimPert.Name = "TextBoxEmbed_CircuitSimPert"
    Me.TextBoxEmbed_CircuitSimPert.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.TextBoxEmbed_CircuitSimPert.Size = New System.Drawing.Size(544, 138)
    Me.TextBoxEmbed_CircuitSimPert.TabIndex = 11
    Me.TextBoxEmbed_CircuitSimPert.Tag = "MenuItem"
    Me.TextBoxEmbed_CircuitSimPert.Text = "TextBoxEmbed_CircuitSimPert"
    Me.ToolTip1.SetToolTip(Me.TextBoxEmbed_CircuitSimPert, resources.GetString("TextBoxEmbed_CircuitSimPert.ToolTip"))
    Me.TextBoxEmbed_CircuitSimPert.WordWrap = False
    'LabelEmbed_SP2
    Me.LabelEmbed_SP2.AutoSize = True
    Me.LabelEmbed_SP2.Location = New System.Drawing.Point(6, 73)
    Me.LabelEmbed_SP2.Name = "LabelEmbed_SP2"
    Me.LabelEmbed_SP2.Size = New System.Drawing.Size(139, 13)
    Me.LabelEmbed_SP2.TabIndex = 5
    Me.LabelEmbed_SP2.Tag = "MenuItem"
    Me.LabelEmbed_SP2.Text = "Port 2 scattering parameters"
    'LabelEmbed_GardarenIsolationInside
    Me.LabelEmbed_GardarenIsolationInside.AutoSize = True
    Me.LabelEmbed_GardarenIsolationInside.Location = New System.Drawing.Point(6, 112)
    Me.LabelEmbed_GardarenIsolationInside.Name = "LabelEmbed_GardarenIsolationInside"
    Me.LabelEmbed_GardarenIsolationInside.Size = New System.Drawing.Size(76, 13)
    Me.LabelEmbed_GardarenIsolationInside.TabIndex = 15
    Me.LabelEmbed_GardarenIsolationInside.Tag = "MenuItem"
    Me.LabelEmbed_GardarenIsolationInside.Text = "Inside isolation"
    'PictureTrans_Embed
    Me.PictureTrans_Embed.Image = CType(resources.GetObject("PictureTrans_Embed.Image"), System.Drawing.Image)
    Me.PictureTrans_Embed.Location = New System.Drawing.Point(12, 40)
    Me.PictureTrans_Embed.Name = "PictureTrans_Embed"
    Me.PictureTrans_Embed.Size = New System.Drawing.Size(630, 315)
    Me.PictureTrans_Embed.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureTrans_Embed.TabIndex = 7
    Me.PictureTrans_Embed.TabStop = False
    'PictureTrans
    Me.PictureTrans.Image = CType(resources.GetObject("PictureTrans.Image"), System.Drawing.Image)
    Me.PictureTrans.Location = New System.Drawing.Point(12, 40)
    Me.PictureTrans.Name = "PictureTrans"
    Me.PictureTrans.Size = New System.Drawing.Size(630, 315)
    Me.PictureTrans.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureTrans.TabIndex = 8
    Me.PictureTrans.TabStop = False
    'PictureEmbed
    Me.PictureEmbed.Image = CType(resources.GetObject("PictureEmbed.Image"), System.Drawing.Image)
    Me.PictureEmbed.Location = New System.Drawing.Point(12, 40)
    Me.PictureEmbed.Name = "PictureEmbed"
    Me.PictureEmbed.Size = New System.Drawing.Size(630, 315)
    Me.PictureEmbed.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureEmbed.TabIndex = 9
    Me.PictureEmbed.TabStop = False
    'ButtonCalculate
    Me.ButtonCalculate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ButtonCalculate.Location = New System.Drawing.Point(208, 637)
    Me.ButtonCalculate.Name = "ButtonCalculate"
    Me.ButtonCalculate.Size = New System.Drawing.Size(231, 34)
    Me.ButtonCalculate.TabIndex = 10
    Me.ButtonCalculate.Text = "Calculate DUT S-Parameters"
    Me.ButtonCalculate.UseVisualStyleBackColor = True
    'ButtonSwitchIso
    Me.ButtonSwitchIso.Location = New System.Drawing.Point(565, 213)
    Me.ButtonSwitchIso.Name = "ButtonSwitchIso"
    Me.ButtonSwitchIso.Size = New System.Drawing.Size(51, 21)
    Me.ButtonSwitchIso.TabIndex = 11
    Me.ButtonSwitchIso.Text = "Browse"
    Me.ButtonSwitchIso.UseVisualStyleBackColor = True
    'LabelEmbed_IsolationTerms
    Me.LabelEmbed_IsolationTerms.AutoSize = True
    Me.LabelEmbed_IsolationTerms.Location = New System.Drawing.Point(6, 73)
    Me.LabelEmbed_IsolationTerms.Name = "LabelEmbed_IsolationTerms"
    Me.LabelEmbed_IsolationTerms.Size = New System.Drawing.Size(74, 13)
    Me.LabelEmbed_IsolationTerms.TabIndex = 10
    Me.LabelEmbed_IsolationTerms.Tag = "MenuItem"
    Me.LabelEmbed_IsolationTerms.Text = "Isolation terms"
    Me.ToolTip1.SetToolTip(Me.LabelEmbed_IsolationTerms, "Isolation terms for a first-tier calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These are optional and are rarely used.")
    'LabelEmbed_SwitchTerms
    Me.LabelEmbed_SwitchTerms.AutoSize = True
    Me.LabelEmbed_SwitchTerms.Location = New System.Drawing.Point(6, 31)
    Me.LabelEmbed_SwitchTerms.Name = "LabelEmbed_SwitchTerms"
    Me.LabelEmbed_SwitchTerms.Size = New System.Drawing.Size(67, 13)
    Me.LabelEmbed_SwitchTerms.TabIndex = 7
    Me.LabelEmbed_SwitchTerms.Tag = "MenuItem"
    Me.LabelEmbed_SwitchTerms.Text = "Switch terms"
    Me.ToolTip1.SetToolTip(Me.LabelEmbed_SwitchTerms, "The switch terms for a first-tier calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Switch-terms must be provid" & _
        "ed for all first-tier calibrations." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Second-tier calibrations have no switch terms.")
    'TabControl1
    Me.TabControl1.Controls.Add(Me.TabPage1)
    Me.TabControl1.Controls.Add(Me.TabPage2)
    Me.TabControl1.Controls.Add(Me.TabPage3)
    Me.TabControl1.Location = New System.Drawing.Point(12, 361)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(630, 266)
    Me.TabControl1.TabIndex = 12
    'TabPage1
    Me.TabPage1.Controls.Add(Me.Label_Pads)
    Me.TabPage1.Controls.Add(Me.CheckInteriorModel)
    Me.TabPage1.Controls.Add(Me.ComboBoxEmbedNetwork)
    Me.TabPage1.Controls.Add(Me.ButtonEmbedBrowse)
    Me.TabPage1.Controls.Add(Me.PictureEmbedStop)
    Me.TabPage1.Controls.Add(Me.PictureEmbedGo)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_Plain_IsolationInside)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_CircuitSim)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_SP1)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_SolVect)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_Gardaren2PortDir)
    Me.TabPage1.Controls.Add(Me.LabelBoxEmbed_CircuitSimPert)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_CovMat)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_GardarenIsolationOutside)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_SP2)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_Plain_IsolationOutside)
    Me.TabPage1.Controls.Add(Me.LabelEmbed_GardarenIsolationInside)
    Me.TabPage1.Controls.Add(Me.TextEmbed_SP1)
    Me.TabPage1.Controls.Add(Me.TextEmbed_Plain_IsolationInside)
    Me.TabPage1.Controls.Add(Me.TextEmbed_CircuitSim)
    Me.TabPage1.Controls.Add(Me.TextEmbed_Gardaren2PortDir)
    Me.TabPage1.Controls.Add(Me.TextEmbed_Plain_IsolationOutside)
    Me.TabPage1.Controls.Add(Me.TextEmbed_GardarenIsolationInside)
    Me.TabPage1.Controls.Add(Me.TextEmbed_Pads)
    Me.TabPage1.Controls.Add(Me.TextEmbed_SolVect)
    Me.TabPage1.Controls.Add(Me.TextEmbed_CovMat)
    Me.TabPage1.Controls.Add(Me.TextBoxEmbed_CircuitSimPert)
    Me.TabPage1.Controls.Add(Me.TextEmbed_SP2)
    Me.TabPage1.Controls.Add(Me.TextEmbed_GardarenIsolationOutside)
    Me.TabPage1.Location = New System.Drawing.Point(4, 22)
    Me.TabPage1.Name = "TabPage1"
    Me.TabPage1.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
    Me.TabPage1.Size = New System.Drawing.Size(622, 240)
    Me.TabPage1.TabIndex = 0
    Me.TabPage1.Text = "Scattering parameters of embedding network"
    Me.TabPage1.ToolTipText = "Calibration results, HFSS files, etc."
    Me.TabPage1.UseVisualStyleBackColor = True
    'Label_Pads
    Me.Label_Pads.AutoSize = True
    Me.Label_Pads.Location = New System.Drawing.Point(6, 31)
    Me.Label_Pads.Name = "Label_Pads"
    Me.Label_Pads.Size = New System.Drawing.Size(127, 13)
    Me.Label_Pads.TabIndex = 34
    Me.Label_Pads.Tag = "MenuItem"
    Me.Label_Pads.Text = "Measurement of the pads"
    'CheckInteriorModel
    Me.CheckInteriorModel.AutoSize = True
    Me.CheckInteriorModel.Location = New System.Drawing.Point(6, 216)
    Me.CheckInteriorModel.Name = "CheckInteriorModel"
    Me.CheckInteriorModel.Size = New System.Drawing.Size(408, 17)
    Me.CheckInteriorModel.TabIndex = 33
    Me.CheckInteriorModel.Tag = "MenuItem"
    Me.CheckInteriorModel.Text = "Use StatistiCAL_X interior coupling model (instead of conventional 16-term model" & _
        ")"
    Me.CheckInteriorModel.UseVisualStyleBackColor = True
    'LabelBoxEmbed_CircuitSimPert
    Me.LabelBoxEmbed_CircuitSimPert.AutoSize = True
    Me.LabelBoxEmbed_CircuitSimPert.Location = New System.Drawing.Point(6, 73)
    Me.LabelBoxEmbed_CircuitSimPert.Name = "LabelBoxEmbed_CircuitSimPert"
    Me.LabelBoxEmbed_CircuitSimPert.Size = New System.Drawing.Size(184, 13)
    Me.LabelBoxEmbed_CircuitSimPert.TabIndex = 32
    Me.LabelBoxEmbed_CircuitSimPert.Tag = "MenuItem"
    Me.LabelBoxEmbed_CircuitSimPert.Text = "Preturbed 4-port circuit-simulation files"
    'TextEmbed_SP1
    Me.TextEmbed_SP1.Location = New System.Drawing.Point(6, 47)
    Me.TextEmbed_SP1.Name = "TextEmbed_SP1"
    Me.TextEmbed_SP1.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_SP1.TabIndex = 22
    Me.TextEmbed_SP1.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_SP1, "Port-one two-port error box.")
    'TextEmbed_Plain_IsolationInside
    Me.TextEmbed_Plain_IsolationInside.Location = New System.Drawing.Point(6, 169)
    Me.TextEmbed_Plain_IsolationInside.Name = "TextEmbed_Plain_IsolationInside"
    Me.TextEmbed_Plain_IsolationInside.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_Plain_IsolationInside.TabIndex = 31
    Me.TextEmbed_Plain_IsolationInside.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_Plain_IsolationInside, "Coupling inside the fixture.")
    'TextEmbed_CircuitSim
    Me.TextEmbed_CircuitSim.Location = New System.Drawing.Point(6, 47)
    Me.TextEmbed_CircuitSim.Name = "TextEmbed_CircuitSim"
    Me.TextEmbed_CircuitSim.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_CircuitSim.TabIndex = 25
    Me.TextEmbed_CircuitSim.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_CircuitSim, "Four-port S-parameters from HFSS or another simulator.")
    'TextEmbed_Gardaren2PortDir
    Me.TextEmbed_Gardaren2PortDir.Location = New System.Drawing.Point(6, 47)
    Me.TextEmbed_Gardaren2PortDir.Name = "TextEmbed_Gardaren2PortDir"
    Me.TextEmbed_Gardaren2PortDir.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_Gardaren2PortDir.TabIndex = 24
    Me.TextEmbed_Gardaren2PortDir.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_Gardaren2PortDir, "Directory with JSigma solution files.")
    'TextEmbed_Plain_IsolationOutside
    Me.TextEmbed_Plain_IsolationOutside.Location = New System.Drawing.Point(6, 128)
    Me.TextEmbed_Plain_IsolationOutside.Name = "TextEmbed_Plain_IsolationOutside"
    Me.TextEmbed_Plain_IsolationOutside.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_Plain_IsolationOutside.TabIndex = 29
    Me.TextEmbed_Plain_IsolationOutside.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_Plain_IsolationOutside, "Coupling outside of the fixture.")
    'TextEmbed_GardarenIsolationInside
    Me.TextEmbed_GardarenIsolationInside.Location = New System.Drawing.Point(6, 128)
    Me.TextEmbed_GardarenIsolationInside.Name = "TextEmbed_GardarenIsolationInside"
    Me.TextEmbed_GardarenIsolationInside.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_GardarenIsolationInside.TabIndex = 30
    Me.TextEmbed_GardarenIsolationInside.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_GardarenIsolationInside, "Coupling inside the fixture.")
    'TextEmbed_Pads
    Me.TextEmbed_Pads.Location = New System.Drawing.Point(6, 47)
    Me.TextEmbed_Pads.Name = "TextEmbed_Pads"
    Me.TextEmbed_Pads.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_Pads.TabIndex = 35
    Me.TextEmbed_Pads.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_Pads, "Solution vector from StatistiCAL Plus.")
    'TextEmbed_SolVect
    Me.TextEmbed_SolVect.Location = New System.Drawing.Point(6, 47)
    Me.TextEmbed_SolVect.Name = "TextEmbed_SolVect"
    Me.TextEmbed_SolVect.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_SolVect.TabIndex = 23
    Me.TextEmbed_SolVect.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_SolVect, "Solution vector from StatistiCAL Plus.")
    'TextEmbed_CovMat
    Me.TextEmbed_CovMat.Location = New System.Drawing.Point(6, 89)
    Me.TextEmbed_CovMat.Name = "TextEmbed_CovMat"
    Me.TextEmbed_CovMat.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_CovMat.TabIndex = 26
    Me.TextEmbed_CovMat.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_CovMat, "Covariance matrix from StatistiCAL Plus." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Binary files are prefered a" & _
        "s they read much faster.")
    'TextEmbed_SP2
    Me.TextEmbed_SP2.Location = New System.Drawing.Point(6, 89)
    Me.TextEmbed_SP2.Name = "TextEmbed_SP2"
    Me.TextEmbed_SP2.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_SP2.TabIndex = 28
    Me.TextEmbed_SP2.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_SP2, "Port 2 two-port error boxes.")
    'TextEmbed_GardarenIsolationOutside
    Me.TextEmbed_GardarenIsolationOutside.Location = New System.Drawing.Point(6, 89)
    Me.TextEmbed_GardarenIsolationOutside.Name = "TextEmbed_GardarenIsolationOutside"
    Me.TextEmbed_GardarenIsolationOutside.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_GardarenIsolationOutside.TabIndex = 27
    Me.TextEmbed_GardarenIsolationOutside.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_GardarenIsolationOutside, "Optional isolation term for coupling path outside the fixture")
    'TabPage2
    Me.TabPage2.Controls.Add(Me.AddPertrubed)
    Me.TabPage2.Controls.Add(Me.SaveInEmbedDir)
    Me.TabPage2.Controls.Add(Me.ComboBoxTotal)
    Me.TabPage2.Controls.Add(Me.ButtonTotalBrowse)
    Me.TabPage2.Controls.Add(Me.PictureBox_TotalStop)
    Me.TabPage2.Controls.Add(Me.LabelTotal_S)
    Me.TabPage2.Controls.Add(Me.LabelTotal_TotalS)
    Me.TabPage2.Controls.Add(Me.LabelTotal_Gardaren2PortDir)
    Me.TabPage2.Controls.Add(Me.LabelTotal_SolVectDUT)
    Me.TabPage2.Controls.Add(Me.LabelTotal_JSigmaBDMat)
    Me.TabPage2.Controls.Add(Me.LabelBoxTotal_SDUTPert)
    Me.TabPage2.Controls.Add(Me.PictureBox_TotalGo)
    Me.TabPage2.Controls.Add(Me.LabelTotal_CovMatDUT)
    Me.TabPage2.Controls.Add(Me.TextBoxTotal_SDUTPert)
    Me.TabPage2.Controls.Add(Me.TextTotal_JSigmaBDMat)
    Me.TabPage2.Controls.Add(Me.TextTotal_CovMatDUT)
    Me.TabPage2.Controls.Add(Me.TextTotal_JSigmaMatrix)
    Me.TabPage2.Controls.Add(Me.LabelTotal_JSigmaMatrix)
    Me.TabPage2.Controls.Add(Me.TextTotal_Gardaren2PortDir)
    Me.TabPage2.Controls.Add(Me.TextTotal_TotalS)
    Me.TabPage2.Controls.Add(Me.TextTotal_S)
    Me.TabPage2.Controls.Add(Me.TextTotal_SolVectDUT)
    Me.TabPage2.Location = New System.Drawing.Point(4, 22)
    Me.TabPage2.Name = "TabPage2"
    Me.TabPage2.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
    Me.TabPage2.Size = New System.Drawing.Size(622, 240)
    Me.TabPage2.TabIndex = 1
    Me.TabPage2.Text = "Uncorrected DUT scattering parameters"
    Me.TabPage2.ToolTipText = "Raw S-parameters or S-parameters of transistor and embedding network"
    Me.TabPage2.UseVisualStyleBackColor = True
    'AddPertrubed
    Me.AddPertrubed.Location = New System.Drawing.Point(430, 213)
    Me.AddPertrubed.Name = "AddPertrubed"
    Me.AddPertrubed.Size = New System.Drawing.Size(129, 21)
    Me.AddPertrubed.TabIndex = 30
    Me.AddPertrubed.Tag = "MenuItem"
    Me.AddPertrubed.Text = "Add perturbed solutions"
    Me.ToolTip1.SetToolTip(Me.AddPertrubed, "Click here to add a set of pertrubed solutions for error analysis generation.")
    Me.AddPertrubed.UseVisualStyleBackColor = True
    Me.AddPertrubed.Visible = False
    'SaveInEmbedDir
    Me.SaveInEmbedDir.AutoSize = True
    Me.SaveInEmbedDir.Location = New System.Drawing.Point(6, 217)
    Me.SaveInEmbedDir.Name = "SaveInEmbedDir"
    Me.SaveInEmbedDir.Size = New System.Drawing.Size(387, 17)
    Me.SaveInEmbedDir.TabIndex = 29
    Me.SaveInEmbedDir.Tag = "MenuItem"
    Me.SaveInEmbedDir.Text = "Save in embedding-network directory (default=scattering-parameter directory)"
    Me.SaveInEmbedDir.UseVisualStyleBackColor = True
    'LabelBoxTotal_SDUTPert
    Me.LabelBoxTotal_SDUTPert.AutoSize = True
    Me.LabelBoxTotal_SDUTPert.Location = New System.Drawing.Point(6, 112)
    Me.LabelBoxTotal_SDUTPert.Name = "LabelBoxTotal_SDUTPert"
    Me.LabelBoxTotal_SDUTPert.Size = New System.Drawing.Size(157, 13)
    Me.LabelBoxTotal_SDUTPert.TabIndex = 28
    Me.LabelBoxTotal_SDUTPert.Tag = "MenuItem"
    Me.LabelBoxTotal_SDUTPert.Text = "Perturbed scattering parameters"
    'TextTotal_SolVectDUT
    Me.TextTotal_SolVectDUT.Location = New System.Drawing.Point(6, 47)
    Me.TextTotal_SolVectDUT.Name = "TextTotal_SolVectDUT"
    Me.TextTotal_SolVectDUT.Size = New System.Drawing.Size(544, 20)
    Me.TextTotal_SolVectDUT.TabIndex = 24
    Me.TextTotal_SolVectDUT.Tag = "MenuItem"
    'TextTotal_Gardaren2PortDir
    Me.TextTotal_Gardaren2PortDir.Location = New System.Drawing.Point(6, 47)
    Me.TextTotal_Gardaren2PortDir.Name = "TextTotal_Gardaren2PortDir"
    Me.TextTotal_Gardaren2PortDir.Size = New System.Drawing.Size(544, 20)
    Me.TextTotal_Gardaren2PortDir.TabIndex = 23
    Me.TextTotal_Gardaren2PortDir.Tag = "MenuItem"
    'TextTotal_TotalS
    Me.TextTotal_TotalS.Location = New System.Drawing.Point(6, 47)
    Me.TextTotal_TotalS.Name = "TextTotal_TotalS"
    Me.TextTotal_TotalS.Size = New System.Drawing.Size(544, 20)
    Me.TextTotal_TotalS.TabIndex = 22
    Me.TextTotal_TotalS.Tag = "MenuItem"
    'TextTotal_JSigmaBDMat
    Me.TextTotal_JSigmaBDMat.Location = New System.Drawing.Point(6, 128)
    Me.TextTotal_JSigmaBDMat.Name = "TextTotal_JSigmaBDMat"
    Me.TextTotal_JSigmaBDMat.Size = New System.Drawing.Size(544, 20)
    Me.TextTotal_JSigmaBDMat.TabIndex = 27
    Me.TextTotal_JSigmaBDMat.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextTotal_JSigmaBDMat, "The block-diagonal terms in the J-Sigma matrix." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This allows for compact stora" & _
        "ge of errors that are uncorrelated with frequency." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These are combine" & _
        "d with the full J-Sigma matrix above.")
    'TextTotal_S
    Me.TextTotal_S.Location = New System.Drawing.Point(6, 47)
    Me.TextTotal_S.Multiline = True
    Me.TextTotal_S.Name = "TextTotal_S"
    Me.TextTotal_S.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.TextTotal_S.Size = New System.Drawing.Size(544, 62)
    Me.TextTotal_S.TabIndex = 21
    Me.TextTotal_S.Tag = "MenuItem"
    Me.TextTotal_S.WordWrap = False
    'TextTotal_CovMatDUT
    Me.TextTotal_CovMatDUT.Location = New System.Drawing.Point(6, 89)
    Me.TextTotal_CovMatDUT.Name = "TextTotal_CovMatDUT"
    Me.TextTotal_CovMatDUT.Size = New System.Drawing.Size(544, 20)
    Me.TextTotal_CovMatDUT.TabIndex = 25
    Me.TextTotal_CovMatDUT.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextTotal_CovMatDUT, "The Covariance matrix with the errors of the uncorrected S-parameters.")
    'TextTotal_JSigmaMatrix
    Me.TextTotal_JSigmaMatrix.Location = New System.Drawing.Point(6, 89)
    Me.TextTotal_JSigmaMatrix.Name = "TextTotal_JSigmaMatrix"
    Me.TextTotal_JSigmaMatrix.Size = New System.Drawing.Size(544, 20)
    Me.TextTotal_JSigmaMatrix.TabIndex = 26
    Me.TextTotal_JSigmaMatrix.Tag = "MenuItem"
    'TabPage3
    Me.TabPage3.Controls.Add(Me.ComboBoxSwitch)
    Me.TabPage3.Controls.Add(Me.Label1)
    Me.TabPage3.Controls.Add(Me.TextEmbed_IsolationTerms)
    Me.TabPage3.Controls.Add(Me.TextEmbed_SwitchTerms)
    Me.TabPage3.Controls.Add(Me.ButtonSwitchIso)
    Me.TabPage3.Controls.Add(Me.LabelEmbed_SwitchTerms)
    Me.TabPage3.Controls.Add(Me.LabelEmbed_IsolationTerms)
    Me.TabPage3.Controls.Add(Me.PictureBoxSwitchStop)
    Me.TabPage3.Controls.Add(Me.PictureBoxSwitchGo)
    Me.TabPage3.Location = New System.Drawing.Point(4, 22)
    Me.TabPage3.Name = "TabPage3"
    Me.TabPage3.Size = New System.Drawing.Size(622, 240)
    Me.TabPage3.TabIndex = 2
    Me.TabPage3.Text = "Switch and isolation terms"
    Me.TabPage3.ToolTipText = "Required only for first-tier calibrations"
    Me.TabPage3.UseVisualStyleBackColor = True
    'ComboBoxSwitch
    Me.ComboBoxSwitch.FormattingEnabled = True
    Me.ComboBoxSwitch.Items.AddRange(New Object() {"First-tier calibration", "Second-tier calibration"})
    Me.ComboBoxSwitch.Location = New System.Drawing.Point(6, 7)
    Me.ComboBoxSwitch.Name = "ComboBoxSwitch"
    Me.ComboBoxSwitch.Size = New System.Drawing.Size(544, 21)
    Me.ComboBoxSwitch.TabIndex = 15
    Me.ComboBoxSwitch.Tag = "MenuItem"
    'Label1
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(3, 213)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(0, 13)
    Me.Label1.TabIndex = 14
    'TextEmbed_IsolationTerms
    Me.TextEmbed_IsolationTerms.Location = New System.Drawing.Point(6, 89)
    Me.TextEmbed_IsolationTerms.Name = "TextEmbed_IsolationTerms"
    Me.TextEmbed_IsolationTerms.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_IsolationTerms.TabIndex = 13
    Me.TextEmbed_IsolationTerms.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_IsolationTerms, "Isolation terms for a first-tier calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "These are optional and are rarely used.")
    'TextEmbed_SwitchTerms
    Me.TextEmbed_SwitchTerms.Location = New System.Drawing.Point(6, 47)
    Me.TextEmbed_SwitchTerms.Name = "TextEmbed_SwitchTerms"
    Me.TextEmbed_SwitchTerms.Size = New System.Drawing.Size(544, 20)
    Me.TextEmbed_SwitchTerms.TabIndex = 12
    Me.TextEmbed_SwitchTerms.Tag = "MenuItem"
    Me.ToolTip1.SetToolTip(Me.TextEmbed_SwitchTerms, "The switch terms for a first-tier calibration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Switch-terms must be provid" & _
        "ed for all first-tier calibrations." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Second-tier calibrations have no switch terms.")
    'PictureBoxSwitchStop
    Me.PictureBoxSwitchStop.Image = CType(resources.GetObject("PictureBoxSwitchStop.Image"), System.Drawing.Image)
    Me.PictureBoxSwitchStop.Location = New System.Drawing.Point(565, 6)
    Me.PictureBoxSwitchStop.Name = "PictureBoxSwitchStop"
    Me.PictureBoxSwitchStop.Size = New System.Drawing.Size(51, 93)
    Me.PictureBoxSwitchStop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureBoxSwitchStop.TabIndex = 17
    Me.PictureBoxSwitchStop.TabStop = False
    'PictureBoxSwitchGo
    Me.PictureBoxSwitchGo.Image = CType(resources.GetObject("PictureBoxSwitchGo.Image"), System.Drawing.Image)
    Me.PictureBoxSwitchGo.Location = New System.Drawing.Point(565, 6)
    Me.PictureBoxSwitchGo.Name = "PictureBoxSwitchGo"
    Me.PictureBoxSwitchGo.Size = New System.Drawing.Size(51, 93)
    Me.PictureBoxSwitchGo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.PictureBoxSwitchGo.TabIndex = 16
    Me.PictureBoxSwitchGo.TabStop = False
    'Form1
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(654, 701)
    Me.Controls.Add(Me.TabControl1)
    Me.Controls.Add(Me.ButtonCalculate)
    Me.Controls.Add(Me.StatusStrip1)
    Me.Controls.Add(Me.MenuStrip1)
    Me.Controls.Add(Me.PictureStandard)
    Me.Controls.Add(Me.PictureEmbed)
    Me.Controls.Add(Me.PictureTrans)
    Me.Controls.Add(Me.PictureTrans_Embed)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MainMenuStrip = Me.MenuStrip1
    Me.MaximizeBox = False
    Me.Name = "Form1"
    Me.Text = "CalibrateDUT Plus"
    CType(Me.PictureStandard, System.ComponentModel.ISupportInitialize).EndInit()
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.StatusStrip1.ResumeLayout(False)
    Me.StatusStrip1.PerformLayout()
    CType(Me.PictureBox_TotalStop, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureBox_TotalGo, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureEmbedStop, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureEmbedGo, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureTrans_Embed, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureTrans, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureEmbed, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TabControl1.ResumeLayout(False)
    Me.TabPage1.ResumeLayout(False)
    Me.TabPage1.PerformLayout()
    Me.TabPage2.ResumeLayout(False)
    Me.TabPage2.PerformLayout()
    Me.TabPage3.ResumeLayout(False)
    Me.TabPage3.PerformLayout()
    CType(Me.PictureBoxSwitchStop, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureBoxSwitchGo, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
