''' <summary>
''' Asks for the name of a MatLab variable and adds it to the Post Processor's input list (Run ▸
''' MatLab ▸ Add to input list). The dialog stays open so several names can be added in turn.
''' </summary>
Public Class MatLabVariable
    Inherits System.Windows.Forms.Form

    Friend WithEvents VariableName As System.Windows.Forms.TextBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Builds the controls in code; SuspendLayout holds layout until every control is placed and
    ''' added, and PerformLayout then lays them out once.
    ''' </summary>
    Public Sub New()
        Label1 = New System.Windows.Forms.Label
        VariableName = New System.Windows.Forms.TextBox
        AddButton = New System.Windows.Forms.Button
        CloseButton = New System.Windows.Forms.Button
        SuspendLayout()
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(12, 12)
        Label1.Text = "MatLab variable name (no spaces or special characters):"
        VariableName.Location = New System.Drawing.Point(12, 32)
        VariableName.Size = New System.Drawing.Size(300, 20)
        ' The box starts with a prompt rather than empty, and Add passes on whatever the box
        ' holds.
        VariableName.Text = "Name to add to list"
        AddButton.Location = New System.Drawing.Point(156, 62)
        AddButton.Size = New System.Drawing.Size(75, 23)
        AddButton.Text = "Add"
        ' A Cancel DialogResult makes Close, or Escape through CancelButton, end a modal showing;
        ' AddButton has none, so Add leaves the dialog open.
        CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        CloseButton.Location = New System.Drawing.Point(237, 62)
        CloseButton.Size = New System.Drawing.Size(75, 23)
        CloseButton.Text = "Close"
        ' Enter clicks Add.
        AcceptButton = AddButton
        CancelButton = CloseButton
        ClientSize = New System.Drawing.Size(324, 97)
        Controls.AddRange(New System.Windows.Forms.Control() {Label1, VariableName, AddButton, CloseButton})
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Text = "Add MatLab variable"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' The text goes as typed to the Post Processor's default form instance; nothing here trims
        ' or checks it.
        My.Forms.PostProcessor.AddMatLabVariable(VariableName.Text)
        ' Selecting the text and refocusing the box lets the next name be typed straight over the
        ' last one.
        VariableName.SelectAll()
        VariableName.Focus()
    End Sub
End Class
