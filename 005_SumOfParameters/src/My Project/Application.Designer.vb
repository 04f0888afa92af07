Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SumOfParameters.SumOfParameters
        End Sub
    End Class
End Namespace
