''' <summary>
''' Lets the user pick the configuration keyword of an enterprise geodatabase; GetConfigKeyword
''' fills cboKeyword and reads OK and Keyword after ShowDialog.
''' </summary>
Public Class frmGetConfigKeyword

    Private m_bOK As Boolean = False
    Private m_sKeyword As String = ""

    ''' <summary>True when the dialog was accepted.</summary>
    Public Property OK() As Boolean
        Get
            Return m_bOK
        End Get
        Set(ByVal value As Boolean)
            m_bOK = value
        End Set
    End Property

    ''' <summary>The chosen or typed keyword.</summary>
    Public Property Keyword() As String
        Get
            Return m_sKeyword
        End Get
        Set(ByVal value As String)
            m_sKeyword = value
        End Set
    End Property

    Private Sub frmGetConfigKeyword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_bOK = False
        m_sKeyword = ""
        ' The first listed keyword is offered; another can be chosen or typed.
        If cboKeyword.Items.Count > 0 And cboKeyword.SelectedIndex < 0 Then cboKeyword.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A blank keyword is refused; the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Trim(cboKeyword.Text) = "" Then
            MsgBox("Choose a configuration keyword.", MsgBoxStyle.Information, "HEM: Configuration Keyword")
            Exit Sub
        End If
        m_sKeyword = cboKeyword.Text
        m_bOK = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_bOK = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
