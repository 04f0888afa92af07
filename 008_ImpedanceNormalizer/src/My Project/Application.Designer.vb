Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ImpedanceNormalizer.ImpedanceNormalizer
        End Sub
    End Class
End Namespace
