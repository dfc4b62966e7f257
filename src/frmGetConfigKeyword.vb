Public Class frmGetConfigKeyword
    Inherits System.Windows.Forms.Form
End Class
