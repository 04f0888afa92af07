Public Class CheckOnClickTests
    ''' <summary>
    ''' "Override default results directory" has a sub-menu of its own (the folder box), which Mono's
    ''' ToolStripMenuItem does not tick on a click by itself; PerformClick goes the way a mouse click does.
    ''' </summary>
    <Fact>
    Public Sub AClickOnOverrideResultsDirectoryTicksItAndTheResultLandsThere()
        Dim Dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CC" & Guid.NewGuid().ToString("N"))
        Dim Chosen = Directory.CreateDirectory(Path.Combine(Dir, "chosen")).FullName
        Dim Form As New Global.SumOfParameters.SumOfParameters
        Try
            Form.Show()
            Item(Of TextBox)(Form, "TextExpression").Text = "1+2"
            Item(Of ToolStripTextBox)(Form, "NumberMonteCarloSimulations").Text = "0"
            Dim Override = Item(Of ToolStripMenuItem)(Form, "SelectResultsDirectoryToolStripMenuItem")
            Answer({Chosen}, Sub() Override.PerformClick())
            Assert.True(Override.Checked)
            Answer({},
                Sub()
                    Try
                        Item(Of ToolStripMenuItem)(Form, "CreateResultWithUncertaintiesToolStripMenuItem").PerformClick()
                    Catch ex As ComponentModel.Win32Exception
                        ' The run ends by opening the .meas with a desktop program, which Mono has not got.
                    End Try
                End Sub)
            Assert.NotEmpty(Directory.GetFiles(Chosen, "*.variables"))
        Finally
            Form.Close()
            Directory.Delete(Dir, True)
        End Try
    End Sub
End Class
