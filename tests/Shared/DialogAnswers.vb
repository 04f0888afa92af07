Imports System.Collections.Generic
Imports System.Reflection

''' <summary>
''' Answers the file dialogs a form opens as a user would: gives the dialog the next path as its file
''' name (a folder dialog as its folder) and closes it with OK; any other modal window fails the test.
''' </summary>
Friend Module DialogAnswers
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <param name="filterIndex">The file type the user picks (1-based), 0 to leave the program's.</param>
    ''' <param name="messages">Where given, the message boxes are read into it and closed instead.</param>
    Sub Answer(paths As String(), action As Action, Optional filterIndex As Integer = 0, Optional messages As List(Of String) = Nothing)
        Dim q As New Queue(Of String)(paths)
        Dim unexpected As String = ""
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form).ToArray()
                    If Not f.Modal Then Continue For
                    If q.Count > 0 AndAlso f.GetType().Name = "DialogForm" Then
                        Dim owner = f.GetType().GetField("owner", Flags).GetValue(f)
                        If TypeOf owner Is FolderBrowserDialog Then
                            CType(owner, FolderBrowserDialog).SelectedPath = q.Dequeue()
                        Else
                            Dim dlg = CType(owner, FileDialog)
                            dlg.FileName = q.Dequeue()
                            If filterIndex > 0 Then dlg.FilterIndex = filterIndex
                            ' Closed with OK as the Open/Save button would, without the button's write to the shared
                            ' ~/.recently-used, which blocks while another process holds it.
                            GetType(FileDialog).GetField("disable_form_closed_event", Flags).SetValue(dlg, True)
                        End If
                        f.DialogResult = DialogResult.OK
                    ElseIf messages IsNot Nothing AndAlso f.GetType().Name = "MessageBoxForm" Then
                        messages.Add(CStr(f.GetType().GetField("msgbox_text", Flags).GetValue(f)))
                        f.Close()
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

    ''' <summary>A control or menu item of the form by its name.</summary>
    Function Item(Of T)(form As Form, name As String) As T
        Return CType(form.GetType().GetProperty(name, Flags Or BindingFlags.Public).GetValue(form), T)
    End Function
End Module
