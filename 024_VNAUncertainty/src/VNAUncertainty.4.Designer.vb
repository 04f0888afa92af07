Partial Class VNAUncertainty
    Inherits System.Windows.Forms.Form

    Friend WithEvents BeforeEfficiencyBox As System.Windows.Forms.GroupBox
    Friend WithEvents AfterEfficiencyBox As System.Windows.Forms.GroupBox
    Friend WithEvents UsePMCalFactorInsteadOfEff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReferenceplaneTranslationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReferencePlaneTrans As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SecondtierCalibration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FixtureLength1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents FixtureLength2 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents MultiCalEpsilonEffectiveOptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrequencyToStartUsingPriorValuesOfEpsEffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EPS_TRACK_FREQ As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents NumberOfAveragesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EPS_NUMBER_FREQ As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SignToleranceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SIGN_TOL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents IncludeBothBeforeAndAfterInUncertaintyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunCalculationsInParallel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Extract1Port As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Extract1PortValue As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TRLRefImpedance50OhmsSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UseOscilloscopeToCalibratePhaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WaveparameterAmplitudeNormalizationWhenUsingpowerFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WaveNormalization As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
