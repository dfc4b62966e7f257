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

End Class
