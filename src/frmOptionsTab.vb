Public Class frmOptionsTab
    Inherits System.Windows.Forms.Form
End Class
