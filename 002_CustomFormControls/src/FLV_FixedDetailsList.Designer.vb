Partial Class FLV_FixedDetailsList

    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolStripItemEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripItemPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripMenuItemClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripItemCreate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripItemDelete As System.Windows.Forms.ToolStripMenuItem

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripItemEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripItemPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripItemCreate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        ' 
        ' HScrollBar1
        ' 
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 0)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(80, 23)
        Me.HScrollBar1.TabIndex = 0
        ' 
        ' ContextMenuStrip1
        ' 
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripItemEdit, Me.ToolStripItemCreate, Me.ToolStripSeparator1, Me.ToolStripItemPaste, Me.ToolStripMenuItemClear, Me.ToolStripItemDelete})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(318, 120)
        ' 
        ' ToolStripItemEdit
        ' 
        Me.ToolStripItemEdit.Name = "ToolStripItemEdit"
        Me.ToolStripItemEdit.Size = New System.Drawing.Size(317, 22)
        Me.ToolStripItemEdit.Text = "Edit"
        ' 
        ' ToolStripSeparator1
        ' 
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(314, 6)
        ' 
        ' ToolStripItemPaste
        ' 
        Me.ToolStripItemPaste.Name = "ToolStripItemPaste"
        Me.ToolStripItemPaste.ShortcutKeys = Keys.Control Or Keys.V
        Me.ToolStripItemPaste.Size = New System.Drawing.Size(317, 22)
        Me.ToolStripItemPaste.Text = "Paste"
        ' 
        ' ToolStripMenuItemClear
        ' 
        Me.ToolStripMenuItemClear.Name = "ToolStripMenuItemClear"
        Me.ToolStripMenuItemClear.Size = New System.Drawing.Size(317, 22)
        Me.ToolStripMenuItemClear.Text = "Clear"
        ' 
        ' ToolStripItemDelete
        ' 
        Me.ToolStripItemDelete.Name = "ToolStripItemDelete"
        Me.ToolStripItemDelete.ShortcutKeys = Keys.Delete
        Me.ToolStripItemDelete.Size = New System.Drawing.Size(317, 22)
        Me.ToolStripItemDelete.Text = "Delete"
        ' 
        ' ToolStripItemCreate
        ' 
        Me.ToolStripItemCreate.Name = "ToolStripItemCreate"
        Me.ToolStripItemCreate.Size = New System.Drawing.Size(317, 22)
        Me.ToolStripItemCreate.Text = "Create parameter, model or cascade or select existing file"
        Me.ToolStripItemCreate.ToolTipText = "Create parameter, model or cascade or select existing file."
        ' 
        ' ToolTip1
        ' 
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
