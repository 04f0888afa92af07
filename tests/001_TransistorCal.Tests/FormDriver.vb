Imports System.Collections.Generic
Imports System.Reflection

''' <summary>
''' Drives a form as a user would: answers its file dialogs by typing the next path into the
''' dialog's file-name box and pressing Open/Save, and fails on any other modal window (a message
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
                        Dim dlg = f.GetType().GetField("owner", Flags).GetValue(f)
                        CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(dlg), ComboBox).Text = q.Dequeue()
                        CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(dlg), Button).PerformClick()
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
