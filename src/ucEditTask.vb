Public Class ucEditTask
    Inherits System.Windows.Forms.UserControl
End Class
