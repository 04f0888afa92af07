Imports System.Collections.Generic
Imports System.Reflection

''' <summary>
''' Drives a form as a user would: answers its file dialogs by giving each the next path as its
''' file name and closing it with OK, and fails on any other modal window (a message
''' box), which it closes so that the test cannot hang.
''' </summary>
Friend Module FormDriver
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Sub Answer(paths As String(), action As Action)
        Dim q As New Queue(Of String)(paths)
        Dim unexpected As String = ""
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form).ToArray()
                    If Not f.Modal Then Continue For
                    If f.GetType().Name = "DialogForm" AndAlso q.Count > 0 Then
                        Dim dlg = CType(f.GetType().GetField("owner", Flags).GetValue(f), FileDialog)
                        dlg.FileName = q.Dequeue()
                        ' Closed with OK as the Open/Save button would, without the button's write to the shared
                        ' ~/.recently-used, which blocks while another process holds it.
                        GetType(FileDialog).GetField("disable_form_closed_event", Flags).SetValue(dlg, True)
                        f.DialogResult = DialogResult.OK
                    Else
                        unexpected &= f.Text & ": " & String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)) & vbLf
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

    ''' <summary>A control or menu item of the form by its name.</summary>
    Function Item(Of T)(form As Form, name As String) As T
        Return CType(form.GetType().GetProperty(name, Flags).GetValue(form), T)
    End Function
End Module
