Public Class frmImportToEvents
    Inherits System.Windows.Forms.Form
End Class
