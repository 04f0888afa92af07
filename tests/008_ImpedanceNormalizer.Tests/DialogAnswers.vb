Imports System.Collections.Generic
Imports System.Reflection

''' <summary>
''' Answers the file dialogs a form opens as a user would: types the next path into the dialog's
''' file-name box and presses its Open/Save button.
''' </summary>
Friend Module DialogAnswers
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Sub Answer(paths As String(), action As Action)
        Dim q As New Queue(Of String)(paths)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form).ToArray()
                    If q.Count = 0 OrElse f.GetType().Name <> "DialogForm" Then Continue For
                    Dim dlg = f.GetType().GetField("owner", Flags).GetValue(f)
                    CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(dlg), ComboBox).Text = q.Dequeue()
                    CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(dlg), Button).PerformClick()
                Next
            End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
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
