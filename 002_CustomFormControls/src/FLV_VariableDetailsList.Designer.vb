Partial Class FLV_VariableDetailsList
    Inherits System.Windows.Forms.ListView

    ' Designer added this
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar

    ' Designer added this
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripItemEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripItemPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ChangeStdType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMeasure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMeasure1atatime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Port1Connection As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Port2Connection As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripItemCreate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripItemDelete As System.Windows.Forms.ToolStripMenuItem

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ChangeStdType = New System.Windows.Forms.ToolStripComboBox
        Me.Port1Connection = New System.Windows.Forms.ToolStripComboBox
        Me.Port2Connection = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripItemEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripItemPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripItemDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMeasure = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMeasure1atatime = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolStripItemCreate = New System.Windows.Forms.ToolStripMenuItem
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
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangeStdType, Me.Port1Connection, Me.Port2Connection, Me.ToolStripSeparator1, Me.ToolStripItemEdit, Me.ToolStripItemCreate, Me.ToolStripSeparator2, Me.ToolStripItemPaste, Me.ToolStripItemDelete, Me.ToolStripSeparator3, Me.ToolStripMeasure, Me.ToolStripMeasure1atatime})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(282, 204)
        '
        'ChangeStdType
        '
        Me.ChangeStdType.AutoCompleteCustomSource.AddRange(New String() {"Load", "Thru"})
        Me.ChangeStdType.Items.AddRange(New Object() {"Ignore", "Thru", "Line", "Reflect", "Load", "Reciprocal adapter", "Attenuator", "Isolation standard", "Switch terms", "XTalk (S21=S12=0)", "XTalk (S21=S12<>0)"})
        Me.ChangeStdType.MaxDropDownItems = 10
        Me.ChangeStdType.Name = "ChangeStdType"
        Me.ChangeStdType.Size = New System.Drawing.Size(221, 20)
        '
        'Port1Connection
        '
        Me.Port1Connection.Items.AddRange(New Object() {"1"})
        Me.Port1Connection.Name = "Port1Connection"
        Me.Port1Connection.Size = New System.Drawing.Size(121, 20)
        '
        'Port2Connection
        '
        Me.Port2Connection.Items.AddRange(New Object() {"2"})
        Me.Port2Connection.Name = "Port2Connection"
        Me.Port2Connection.Size = New System.Drawing.Size(121, 20)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(278, 6)
        '
        'ToolStripItemEdit
        '
        Me.ToolStripItemEdit.Name = "ToolStripItemEdit"
        Me.ToolStripItemEdit.Size = New System.Drawing.Size(281, 22)
        Me.ToolStripItemEdit.Text = "Edit"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(278, 6)
        '
        'ToolStripItemPaste
        '
        Me.ToolStripItemPaste.Name = "ToolStripItemPaste"
        Me.ToolStripItemPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.ToolStripItemPaste.Size = New System.Drawing.Size(281, 22)
        Me.ToolStripItemPaste.Text = "Paste"
        '
        'ToolStripItemDelete
        '
        Me.ToolStripItemDelete.Name = "ToolStripItemDelete"
        Me.ToolStripItemDelete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.ToolStripItemDelete.Size = New System.Drawing.Size(281, 22)
        Me.ToolStripItemDelete.Text = "Delete"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(278, 6)
        '
        'ToolStripMeasure
        '
        Me.ToolStripMeasure.Name = "ToolStripMeasure"
        Me.ToolStripMeasure.Size = New System.Drawing.Size(281, 22)
        Me.ToolStripMeasure.Text = "Measure"
        Me.ToolStripMeasure.ToolTipText = "Measure the standard with SoftPlot"
        Me.ToolStripMeasure.Visible = False
        '
        'ToolStripMeasure1atatime
        '
        Me.ToolStripMeasure1atatime.Name = "ToolStripMeasure1atatime"
        Me.ToolStripMeasure1atatime.Size = New System.Drawing.Size(281, 22)
        Me.ToolStripMeasure1atatime.Text = "Measure one port at a time"
        Me.ToolStripMeasure1atatime.ToolTipText = "Measure the standard one port at a time with SoftPlot"
        Me.ToolStripMeasure1atatime.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'ToolStripItemCreate
        '
        Me.ToolStripItemCreate.Name = "ToolStripItemCreate"
        Me.ToolStripItemCreate.Size = New System.Drawing.Size(319, 22)
        Me.ToolStripItemCreate.Text = "Create parameter, model or cascade, or select existing file"
        Me.ToolStripItemCreate.ToolTipText = "Create new parameter, model, or cascade, or select existing file."
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
