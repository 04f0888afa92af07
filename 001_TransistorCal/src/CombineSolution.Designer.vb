<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CombineSolution
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CombineSolution))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Calculate = New System.Windows.Forms.Button()
        Me.AddToList = New System.Windows.Forms.Button()
        Me.SupplementarySolutions = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.DoNotAverage = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Calculate, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.AddToList, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(415, 229)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(213, 29)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(74, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 23)
        Me.Button2.TabIndex = 31
        Me.Button2.Text = "Clear List"
        '
        'Calculate
        '
        Me.Calculate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Calculate.Enabled = False
        Me.Calculate.Location = New System.Drawing.Point(145, 3)
        Me.Calculate.Name = "Calculate"
        Me.Calculate.Size = New System.Drawing.Size(64, 23)
        Me.Calculate.TabIndex = 0
        Me.Calculate.Text = "Calculate"
        '
        'AddToList
        '
        Me.AddToList.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.AddToList.Location = New System.Drawing.Point(3, 3)
        Me.AddToList.Name = "AddToList"
        Me.AddToList.Size = New System.Drawing.Size(65, 23)
        Me.AddToList.TabIndex = 1
        Me.AddToList.Text = "Add to List"
        '
        'SupplementarySolutions
        '
        Me.SupplementarySolutions.Location = New System.Drawing.Point(12, 25)
        Me.SupplementarySolutions.Multiline = True
        Me.SupplementarySolutions.Name = "SupplementarySolutions"
        Me.SupplementarySolutions.Size = New System.Drawing.Size(616, 198)
        Me.SupplementarySolutions.TabIndex = 24
        Me.SupplementarySolutions.Tag = "MenuItem"
        Me.SupplementarySolutions.Text = "SupplementarySolutions"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Solution directories:"
        '
        'DoNotAverage
        '
        Me.DoNotAverage.AutoSize = True
        Me.DoNotAverage.Location = New System.Drawing.Point(12, 236)
        Me.DoNotAverage.Name = "DoNotAverage"
        Me.DoNotAverage.Size = New System.Drawing.Size(175, 17)
        Me.DoNotAverage.TabIndex = 31
        Me.DoNotAverage.Tag = "MenuItem"
        Me.DoNotAverage.Text = "Replace mean with first solution"
        Me.DoNotAverage.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 264)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(640, 22)
        Me.StatusStrip1.TabIndex = 32
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(47, 17)
        Me.ToolStripStatusLabel1.Text = "Ready."
        '
        'CombineSolution
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 286)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.DoNotAverage)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SupplementarySolutions)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CombineSolution"
        Me.Text = "CalibrateDUT Plus - Combine Solutions"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Calculate As System.Windows.Forms.Button
    Friend WithEvents AddToList As System.Windows.Forms.Button
    Friend WithEvents SupplementarySolutions As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents DoNotAverage As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
End Class
