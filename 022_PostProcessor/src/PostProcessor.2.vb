Partial Public Class PostProcessor
    Inherits System.Windows.Forms.Form

End Class
