''' <summary>
''' Status-strip update handed to long calculations: the status text plus the progress bar's value
''' and maximum.
''' </summary>
Public Delegate Sub ToolStripDelegate(ByVal ToolStripText As String, ByVal ProgressBarValue As Integer, ByVal ProgressBarMax As Integer)
