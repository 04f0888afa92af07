Namespace My
    ' Starts the program on its main form.
    Partial Friend Class MyApplication
        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PostProcessorList.PostProcessorListForm
        End Sub
    End Class
End Namespace
