Partial Class Form1
    Inherits System.Windows.Forms.Form


    Friend WithEvents S11ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents S21ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents S12ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents S22ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents S22UncertaintyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MasonsUnilateralGainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CurrentGainH21ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaximumStableGainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaximumAvailableGainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PointbypointUncertaintyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PointbypointUncertaintyToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolutionVectorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JsigmaMatricesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CovarianceMatricesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EverythingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelEmbed_Plain_IsolationInside As System.Windows.Forms.Label
    Friend WithEvents LabelEmbed_Plain_IsolationOutside As System.Windows.Forms.Label
    Friend WithEvents TextBoxTotal_SDUTPert As System.Windows.Forms.TextBox
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CombineSoutionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CovarianceMatrixToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextFormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BinaryFormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelEmbed_SwitchTerms As System.Windows.Forms.Label
    Friend WithEvents ButtonSwitchIso As System.Windows.Forms.Button
    Friend WithEvents LabelEmbed_IsolationTerms As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TextEmbed_IsolationTerms As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_SwitchTerms As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextTotal_TotalS As System.Windows.Forms.TextBox
    Friend WithEvents TextTotal_S As System.Windows.Forms.TextBox
    Friend WithEvents LabelBoxTotal_SDUTPert As System.Windows.Forms.Label
    Friend WithEvents TextTotal_JSigmaBDMat As System.Windows.Forms.TextBox
    Friend WithEvents TextTotal_CovMatDUT As System.Windows.Forms.TextBox
End Class
