''' <summary>
''' Fills a shown form with two scope files, one auxiliary file, a measurement frequency and a
''' column choice, saves it, then clicks New and requires the form's state to equal the one captured
''' right after it was shown. The State lambda builds that state as one string from the title, the
''' scope list's count, the column text, whether Calculate is enabled and the auxiliary name=value
''' pairs, so any of these that New leaves changed breaks the equality.
''' </summary>
Public Class NewMenuTests
    <Fact>
    Public Sub NewLeavesTheFormAsAtStart()
        ' Not under the temporary folder, where the program asks before saving a menu.
        Dim Dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TBC" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Dim form As New Global.TimeBaseCorrection.TBC()
        form.Show()
        Dim Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' Scope and Aux are typed Object, so Items and AddToList on them are bound at run time.
        Dim Scope = form.GetType().GetField("flvScopeMeasurements", Flags).GetValue(form)
        Dim Aux = form.GetType().GetField("flvAuxMeasurements", Flags).GetValue(form)
        Dim State = Function() String.Join("|", form.Text, Scope.Items.Count, Item(Of ComboBox)(form, "ComboBox_MeasCol").Text,
            Item(Of ToolStripMenuItem)(form, "CalculateToolStripMenuItem").Enabled, String.Join(",", CType(Aux, ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "=" & i.SubItems(1).Text)))
        Dim AtStart = State()
        For n = 1 To 3
            Dim FileName = Path.Combine(Dir, "Scope" & n & ".dat")
            File.WriteAllText(FileName, "0" & vbTab & "1")
            ' Scope1 and Scope2 go to the scope list; Scope3 goes to auxiliary slot 0.
            If n < 3 Then Scope.AddToList(FileName) Else Aux.AddToList(FileName, 0)
        Next
        Item(Of TextBox)(form, "TextBox_MeasFreq").Text = "1"
        Item(Of ComboBox)(form, "ComboBox_MeasCol").SelectedIndex = 0
        Answer({Path.Combine(Dir, "run.tbc")}, Sub() Item(Of ToolStripMenuItem)(form, "SaveAsToolStripMenuItem").PerformClick())
        ' The filled form must differ from the start state, or the equality after New would prove
        ' nothing.
        Assert.NotEqual(AtStart, State())
        Item(Of ToolStripMenuItem)(form, "NewToolStripMenuItem").PerformClick()
        Assert.Equal(AtStart, State())
        ' A later edit checks the inputs again, the auxiliary slots included.
        Item(Of TextBox)(form, "TextBox_MeasFreq").Text = "2"
        form.Close()
        Directory.Delete(Dir, True)
    End Sub
End Class
