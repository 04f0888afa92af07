Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Mechanism.Parameter
        End Sub
    End Class
End Namespace
