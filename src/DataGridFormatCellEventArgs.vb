''' <summary>
''' What a FormattableTextBoxColumn hands to its SetCellFormat handlers: the cell (row and column)
''' and the brushes, font and drawing choice a handler may set. Whatever stays Nothing keeps the
''' grid's own value; the dispose flags pass a handler's brush or font to the column to dispose.
''' </summary>
Public Class DataGridFormatCellEventArgs
    Inherits EventArgs

    Public Row As Integer
    Public Column As Integer
    Public BackBrush As Brush
    Public ForeBrush As Brush
    Public TextFont As Font
    Public UseBaseClassDrawing As Boolean = True
    Public BackBrushDispose As Boolean
    Public ForeBrushDispose As Boolean
    Public TextFontDispose As Boolean

    Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal cellValue As Object)
        Me.Row = row
        Me.Column = column
    End Sub
End Class
