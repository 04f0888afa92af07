Partial Class FLV_VariableDetailsList_Parameter
    Inherits System.Windows.Forms.ListView

    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolStripItemEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripItemEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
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
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripItemEdit, Me.ToolStripMenuDelete, Me.ToolStripSeparator1, Me.ToolStripPaste})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(144, 76)
        '
        'ToolStripItemEdit
        '
        Me.ToolStripItemEdit.Enabled = False
        Me.ToolStripItemEdit.Name = "ToolStripItemEdit"
        Me.ToolStripItemEdit.Size = New System.Drawing.Size(143, 22)
        Me.ToolStripItemEdit.Text = "Edit"
        Me.ToolStripItemEdit.ToolTipText = "Edit the parameter"
        '
        'ToolStripMenuDelete
        '
        Me.ToolStripMenuDelete.Enabled = False
        Me.ToolStripMenuDelete.Name = "ToolStripMenuDelete"
        Me.ToolStripMenuDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.ToolStripMenuDelete.Size = New System.Drawing.Size(143, 22)
        Me.ToolStripMenuDelete.Text = "Delete"
        Me.ToolStripMenuDelete.ToolTipText = "Delete the parameter from the list"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(140, 6)
        '
        'ToolStripPaste
        '
        Me.ToolStripPaste.Name = "ToolStripPaste"
        Me.ToolStripPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.ToolStripPaste.Size = New System.Drawing.Size(143, 22)
        Me.ToolStripPaste.Text = "Paste"
        Me.ToolStripPaste.ToolTipText = "Paste a file or files into the box"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
