''' <summary>
''' Declared at namespace level so any DORDEZO class can raise or handle cell-format events with
''' this signature.
''' </summary>
Public Delegate Sub FormatCellEventHandler(ByVal sender As Object, ByVal e As DORDEZO.DataGridFormatCellEventArgs)
