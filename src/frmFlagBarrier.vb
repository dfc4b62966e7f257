Public Class frmFlagBarrier
    Inherits System.Windows.Forms.Form
End Class
