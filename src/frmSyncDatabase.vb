Public Class frmSyncDatabase
    Inherits System.Windows.Forms.Form
End Class
