Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ParameterViewer.ParameterViewer
        End Sub
    End Class
End Namespace
