Partial Class FLV_VariableDetailsListMeas
    Inherits System.Windows.Forms.ListView

    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolStripItemEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripItemPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripItemDelete As System.Windows.Forms.ToolStripMenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripItemEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripItemPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripItemDelete = New System.Windows.Forms.ToolStripMenuItem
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
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripItemEdit, Me.ToolStripSeparator2, Me.ToolStripItemPaste, Me.ToolStripItemDelete})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(144, 76)
        '
        'ToolStripItemEdit
        '
        Me.ToolStripItemEdit.Name = "ToolStripItemEdit"
        Me.ToolStripItemEdit.Size = New System.Drawing.Size(143, 22)
        Me.ToolStripItemEdit.Text = "Edit"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(140, 6)
        '
        'ToolStripItemPaste
        '
        Me.ToolStripItemPaste.Name = "ToolStripItemPaste"
        Me.ToolStripItemPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.ToolStripItemPaste.Size = New System.Drawing.Size(143, 22)
        Me.ToolStripItemPaste.Text = "Paste"
        '
        'ToolStripItemDelete
        '
        Me.ToolStripItemDelete.Name = "ToolStripItemDelete"
        Me.ToolStripItemDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.ToolStripItemDelete.Size = New System.Drawing.Size(143, 22)
        Me.ToolStripItemDelete.Text = "Delete"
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
