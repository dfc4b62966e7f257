Public Class frmEventTableManager
    Inherits System.Windows.Forms.Form
End Class
