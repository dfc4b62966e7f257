Public Class ucEditTarget
    Inherits System.Windows.Forms.UserControl
End Class
