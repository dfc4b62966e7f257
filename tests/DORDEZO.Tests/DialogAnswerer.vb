Imports System.Windows.Forms

''' <summary>
''' Answers the modal dialogs and message boxes that the add-in opens during a test, so that no
''' test waits on a person. A WinForms timer on the test's thread ticks inside the modal loop,
''' keeps the open form's caption and message, and closes it with the answer given.
''' </summary>
Public NotInheritable Class DialogAnswerer
    Implements IDisposable

    Private ReadOnly m_timer As New Timer()
    Private ReadOnly m_answers As New Queue(Of Func(Of Form, DialogResult))
    Private ReadOnly m_default As DialogResult

    ''' <summary>Each dialog seen: its caption and, for a message box, its message.</summary>
    Public ReadOnly Seen As New List(Of String)

    ''' <param name="defaultAnswer">The answer to dialogs that come after the queued answers.</param>
    Public Sub New(Optional ByVal defaultAnswer As DialogResult = DialogResult.OK)
        m_default = defaultAnswer
        m_timer.Interval = 50
        AddHandler m_timer.Tick, AddressOf OnTick
        m_timer.Start()
    End Sub

    ''' <summary>Queues the answer to the next dialog.</summary>
    Public Sub Answer(ByVal result As DialogResult)
        m_answers.Enqueue(Function(f) result)
    End Sub

    ''' <summary>Queues an action on the next dialog (fill its controls, click a button...);
    ''' the form is then closed with the result the action returns.</summary>
    Public Sub Answer(ByVal action As Func(Of Form, DialogResult))
        m_answers.Enqueue(action)
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In System.Windows.Forms.Application.OpenForms
            If f.Modal AndAlso f.Visible Then
                m_timer.Stop()
                Try
                    Seen.Add(f.Text & ": " & MessageOf(f))
                    Dim result As DialogResult = m_default
                    If m_answers.Count > 0 Then result = m_answers.Dequeue()(f)
                    If result <> DialogResult.None AndAlso f.Visible Then f.DialogResult = result
                Finally
                    m_timer.Start()
                End Try
                Exit For
            End If
        Next
    End Sub

    ''' <summary>The text a message box shows (Mono keeps it in a private field), else "".</summary>
    Private Shared Function MessageOf(ByVal f As Form) As String
        Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fld Is Nothing Then Return ""
        Return CStr(fld.GetValue(f))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub
End Class
