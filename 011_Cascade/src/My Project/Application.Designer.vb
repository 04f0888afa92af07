Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Cascade.Cascade
        End Sub
    End Class
End Namespace
