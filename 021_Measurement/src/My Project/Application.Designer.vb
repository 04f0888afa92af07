Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Measurement.Measurement
        End Sub
    End Class
End Namespace
