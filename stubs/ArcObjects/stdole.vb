' Stand-in for the host's stdole font types (OLE fonts are COM objects, which Mono cannot create).
Namespace stdole
    Public Interface IFontDisp
        Property Name() As String
        Property Size() As Decimal
    End Interface

    Public Class StdFont
        Implements IFontDisp
        Public Property Name() As String Implements IFontDisp.Name
        Public Property Size() As Decimal Implements IFontDisp.Size
    End Class
End Namespace
