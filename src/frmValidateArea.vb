Public Class frmValidateArea
    Inherits System.Windows.Forms.Form
End Class
