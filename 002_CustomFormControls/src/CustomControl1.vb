''' <summary>
''' Friend, so visible only inside this assembly; it adds no behaviour.
''' </summary>
Friend Class CustomControl1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

End Class
