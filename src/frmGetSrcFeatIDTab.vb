Public Class frmGetSrcFeatIDTab
    Inherits System.Windows.Forms.Form
End Class
