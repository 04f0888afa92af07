Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TimeBaseCorrection.TBC
        End Sub
    End Class
End Namespace
