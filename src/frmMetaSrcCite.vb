Public Class frmMetaSrcCite
    Inherits System.Windows.Forms.Form
End Class
