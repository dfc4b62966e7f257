Public Class frmMetaSelSess
    Inherits System.Windows.Forms.Form
End Class
