Partial Class FileListView
    Inherits System.Windows.Forms.ListView

    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher

    Private Sub InitializeComponent()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.NotifyFilter = CType(System.IO.NotifyFilters.LastWrite, System.IO.NotifyFilters)
        Me.FileSystemWatcher1.SynchronizingObject = Me
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
