Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextTotal_SolVectDUT As System.Windows.Forms.TextBox
    Friend WithEvents TextTotal_Gardaren2PortDir As System.Windows.Forms.TextBox
    Friend WithEvents TextTotal_JSigmaMatrix As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_SP1 As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_SolVect As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_CircuitSim As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_Gardaren2PortDir As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_CovMat As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_GardarenIsolationInside As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_Plain_IsolationOutside As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_SP2 As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_GardarenIsolationOutside As System.Windows.Forms.TextBox
    Friend WithEvents TextEmbed_Plain_IsolationInside As System.Windows.Forms.TextBox
    Friend WithEvents LabelBoxEmbed_CircuitSimPert As System.Windows.Forms.Label
    Friend WithEvents PictureBoxSwitchGo As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBoxSwitch As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBoxSwitchStop As System.Windows.Forms.PictureBox
    Friend WithEvents CheckInteriorModel As System.Windows.Forms.CheckBox
    Friend WithEvents SaveInEmbedDir As System.Windows.Forms.CheckBox
    Friend WithEvents AddPertrubed As System.Windows.Forms.Button
    Friend WithEvents TextEmbed_Pads As System.Windows.Forms.TextBox
    Friend WithEvents Label_Pads As System.Windows.Forms.Label
End Class
