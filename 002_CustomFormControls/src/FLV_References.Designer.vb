Partial Class FLV_References
    Inherits System.Windows.Forms.ListView

    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripCopyDOI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripItemOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeStdType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripItemEnable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripURL As System.Windows.Forms.ToolStripMenuItem

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripItemOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripCopyDOI = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripItemEnable = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ChangeStdType = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripURL = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 0)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(80, 23)
        Me.HScrollBar1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripItemOpen, Me.ToolStripSeparator3, Me.ToolStripCopy, Me.ToolStripCopyDOI, Me.ToolStripURL, Me.ToolStripItemEnable})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(205, 120)
        '
        'ToolStripItemOpen
        '
        Me.ToolStripItemOpen.Name = "ToolStripItemOpen"
        Me.ToolStripItemOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.ToolStripItemOpen.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripItemOpen.Text = "Open in browser"
        Me.ToolStripItemOpen.ToolTipText = "Open the reference in your browser." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Use the options pull-down men" & _
            "u to select the browser."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(201, 6)
        '
        'ToolStripCopy
        '
        Me.ToolStripCopy.Name = "ToolStripCopy"
        Me.ToolStripCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.ToolStripCopy.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripCopy.Text = "Copy Reference"
        Me.ToolStripCopy.ToolTipText = "Copy reference into the clipboard"
        '
        'ToolStripCopyDOI
        '
        Me.ToolStripCopyDOI.Name = "ToolStripCopyDOI"
        Me.ToolStripCopyDOI.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripCopyDOI.Text = "Copy DOI"
        Me.ToolStripCopyDOI.ToolTipText = "Copy the DOI into the clipboard"
        '
        'ToolStripItemEnable
        '
        Me.ToolStripItemEnable.Name = "ToolStripItemEnable"
        Me.ToolStripItemEnable.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripItemEnable.Text = "Disable/Enable"
        Me.ToolStripItemEnable.ToolTipText = "Toggle the status of the item in the list"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'ChangeStdType
        '
        Me.ChangeStdType.AutoCompleteCustomSource.AddRange(New String() {"Load", "Thru"})
        Me.ChangeStdType.Items.AddRange(New Object() {"Ignore", "Thru", "Line", "Reflect", "Load", "Reciprocal adapter", "Attenuator", "Isolation standard", "Switch terms", "XTalk (S21=S12=0)", "XTalk (S21=S12<>0)"})
        Me.ChangeStdType.MaxDropDownItems = 10
        Me.ChangeStdType.Name = "ChangeStdType"
        Me.ChangeStdType.Size = New System.Drawing.Size(221, 23)
        '
        'ToolStripURL
        '
        Me.ToolStripURL.Name = "ToolStripURL"
        Me.ToolStripURL.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripURL.Text = "Copy URL"
        Me.ToolStripURL.ToolTipText = "Copy the URL for the reference to the clipboard"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
