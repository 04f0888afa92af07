Partial Class FileListBox
    Inherits System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripItemEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripItemCreateNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripItemPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripItemEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripItemCreateNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripItemPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripItemEdit, Me.ToolStripSeparator1, Me.ToolStripItemCreateNew, Me.ToolStripItemPaste, Me.ToolStripItemDelete})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(134, 98)
        '
        'ToolStripItemEdit
        '
        Me.ToolStripItemEdit.Name = "ToolStripItemEdit"
        Me.ToolStripItemEdit.Size = New System.Drawing.Size(133, 22)
        Me.ToolStripItemEdit.Text = "Edit"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(130, 6)
        '
        'ToolStripItemCreateNew
        '
        Me.ToolStripItemCreateNew.Name = "ToolStripItemCreateNew"
        Me.ToolStripItemCreateNew.Size = New System.Drawing.Size(133, 22)
        Me.ToolStripItemCreateNew.Text = "Create new"
        '
        'ToolStripItemPaste
        '
        Me.ToolStripItemPaste.Name = "ToolStripItemPaste"
        Me.ToolStripItemPaste.Size = New System.Drawing.Size(133, 22)
        Me.ToolStripItemPaste.Text = "Paste"
        '
        'ToolStripItemDelete
        '
        Me.ToolStripItemDelete.Name = "ToolStripItemDelete"
        Me.ToolStripItemDelete.Size = New System.Drawing.Size(133, 22)
        Me.ToolStripItemDelete.Text = "Delete"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'FileListBox
        '
        Me.Size = New System.Drawing.Size(120, 95)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
