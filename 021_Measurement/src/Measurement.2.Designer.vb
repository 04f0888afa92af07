Partial Class Measurement
    Inherits System.Windows.Forms.Form

    Friend WithEvents NumberOfResamplesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NResample As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ResamplingConfidenceIntervalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResampleConfInterval As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SaveToDisk As System.Windows.Forms.Button
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlotFillsFormToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmithFrequency As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SynthesizeMonteCarloSimulationsFromSensititvityAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents NumberOfHistogramBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistogramBins As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents OtherOptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StringUsedToIndicateCommentsInSavedResults As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommentIndicatorText As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents NumberMCSims As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PlotProbabilityDensityFunctionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProvenanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreatedByToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreatedByProgram As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CreatedByVersion As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CreatedByDate As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CreatedByFirstFileName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CreatedByUpdatedFileName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CreatedFromToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreatedFromFirstFileName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CreatedFromUpdatedFileName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents MyVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MyVersion As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents MeasurementConditionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DoubleclickToAddConditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewConditionName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DoubleclickToClearConditionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents MeasurementDocumentation As System.Windows.Forms.TextBox
    Friend WithEvents CreatedByUserName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents MDIFFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MDIFBlockIndex As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents RunPCAAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberOfComponentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Num_PCA_Components As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents Creates1pOrs2pFileInKeysightsdatcvFormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator

End Class
