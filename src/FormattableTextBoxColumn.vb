Imports System.Windows.Forms
Imports System.Drawing

'Provides a DataGridTextBoxColumn that can format the 
'cell drawn in the DataGrid.
Public Class FormattableTextBoxColumn
    Inherits DataGridTextBoxColumn

    ' Define a CellFormat event that notifies the hosting 
    ' DataGrid control when then user needs to format the grid
    '  cell.
    Public Event SetCellFormat As FormatCellEventHandler

    Protected Overloads Overrides Sub Paint _
      (ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)

        Dim UseBase As Boolean
        Dim theColumn As Integer
        Dim args As DataGridFormatCellEventArgs = Nothing
        ' The column index is this style's position in the table style, and handlers receive it
        ' together with the row number.
        theColumn = DataGridTableStyle.GridColumnStyles.IndexOf(Me)
        args = New DataGridFormatCellEventArgs(rowNum, theColumn, GetColumnValueAtRow(source, rowNum))

        ' Handlers may replace the brushes or font, or turn off base drawing. Whatever they leave
        ' Nothing keeps the grid's own value.
        RaiseEvent SetCellFormat(Me, args)
        ' Set the local members to the custom settings
        ' specified in the application code:
        UseBase = True
        If Not (args.BackBrush Is Nothing) Then _
            backBrush = args.BackBrush
        If Not (args.ForeBrush Is Nothing) Then _
            foreBrush = args.ForeBrush

        ' Below, you want to draw the requested font only
        ' if it is not the same as that used by the 
        ' DataGridTextBoxColumn.
        If Not (args.TextFont Is Nothing) Then
            ' Use the custom font specified in the application code:
            g.FillRectangle(backBrush, bounds)

            Dim characterSize As Integer
            Dim txtLength As Integer
            Dim txt2Draw As String
            ' The width of "c" serves as the per-character estimate. A 100 px cell with a 7 px "c"
            ' gives 100 / 7 = 14.29, which rounds to 14 characters. Wider glyphs can still overrun
            ' the cell.
            Try
                ' Know how much text will fit into cell so that
                ' we don't draw all, and longest text does not extend
                characterSize = Fix(Math.Ceiling(g.MeasureString("c", _
          args.TextFont, 20, StringFormat.GenericTypographic).Width()))
                txt2Draw = GetColumnValueAtRow(source, rowNum).ToString()
                txtLength = Math.Min(txt2Draw.Length, _
                    bounds.Width / characterSize)
                ' Draw the string onto the item's bounds.         
                Try
                    ' Text is drawn 2 px below the cell top. If drawing fails, only the filled
                    ' background remains.
                    g.DrawString(txt2Draw.Substring(0, txtLength), _
                    args.TextFont, foreBrush, bounds.X, bounds.Y + 2)
                Catch pEx As Exception
                    Console.WriteLine(pEx.Message)
                End Try

            Catch
                ' Ignore...?
            End Try

            ' Once a custom font is given, base painting is always skipped, even when drawing
            ' failed.
            UseBase = False
        End If

        If Not args.UseBaseClassDrawing Then
            UseBase = False
        End If

        If UseBase Then
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        End If

        ' The dispose flags pass ownership of the handler's brushes and font to this column. They
        ' are disposed after painting, so a handler must not reuse them.
        If Not (args Is Nothing) Then
            If args.BackBrushDispose Then args.BackBrush.Dispose()
            If args.ForeBrushDispose Then args.ForeBrush.Dispose()
            If args.TextFontDispose Then args.TextFont.Dispose()
        End If
    End Sub
End Class
