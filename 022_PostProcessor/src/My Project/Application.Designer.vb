Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PostProcessor.PostProcessor
        End Sub
    End Class
End Namespace
