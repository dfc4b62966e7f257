''' <summary>
''' Prompts for one line of text: OK copies txtInput into InputText and sets UseText True, while
''' Cancel clears UseText and disposes the form. Disposing always resets UseText to False through
''' the Disposed handler.
''' </summary>
Public Class frmTextInput

    Public Property UseText() As Boolean
        Get
            UseText = m_bUse
        End Get
        Set(ByVal value As Boolean)
            m_bUse = value
        End Set
    End Property

    Dim m_sInput As String = ""
    Dim m_bUse As Boolean = False

    Public Property InputText() As String
        Get
            InputText = m_sInput
        End Get
        Set(ByVal value As String)
            m_sInput = value
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        UseText = False
        Me.Hide()
        Me.Dispose()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        InputText = Me.txtInput.Text
        UseText = True
        ' Hiding without disposing keeps InputText and UseText readable by the caller after the
        ' prompt closes.
        Me.Hide()

    End Sub

    Private Sub frmTextInput_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        UseText = False

    End Sub
End Class
