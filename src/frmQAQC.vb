Public Class frmQAQC
    Inherits System.Windows.Forms.Form
End Class
