Imports System.Collections.Generic
Imports System.Reflection

''' <summary>
''' Answers the file dialogs a form opens as a user would: gives the dialog the next path as its file
''' name and closes it with OK; any other modal window fails the test.
''' </summary>
Friend Module DialogAnswers
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Sub Answer(paths As String(), action As Action)
        Dim q As New Queue(Of String)(paths)
        Dim unexpected As String = ""
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form).ToArray()
                    If Not f.Modal Then Continue For
                    If q.Count > 0 AndAlso f.GetType().Name = "DialogForm" Then
                        Dim dlg = CType(f.GetType().GetField("owner", Flags).GetValue(f), FileDialog)
                        dlg.FileName = q.Dequeue()
                        ' Closed with OK as the Open/Save button would, without the button's write to the shared
                        ' ~/.recently-used, which blocks while another process holds it.
                        GetType(FileDialog).GetField("disable_form_closed_event", Flags).SetValue(dlg, True)
                        f.DialogResult = DialogResult.OK
                    Else
                        ' Any other modal window (a message box) fails the test instead of hanging it.
                        unexpected &= f.Text & vbLf
                        f.Close()
                    End If
                Next
            End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
        Assert.Equal("", unexpected)
        Assert.Equal(0, q.Count)
    End Sub

    ''' <summary>Shows the form, clicks the named button and closes the other windows it opened.</summary>
    Sub Click(form As Form, button As String, paths As String())
        form.Show()
        Answer(paths, Sub() CType(form.Controls.Find(button, True)(0), Button).PerformClick())
        For Each f In Application.OpenForms.Cast(Of Form).ToArray()
            If f IsNot form Then f.Close()
        Next
    End Sub
End Module
