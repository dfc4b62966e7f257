''' <summary>
''' Asks whether clsConvPtToFlag makes edge flags or barriers from the selected points.
''' </summary>
Public Class frmFlagBarrier
    Inherits System.Windows.Forms.Form

    Private m_sFlagOrBarrier As String = ""

    ''' <summary>
    ''' "Flag" or "Barrier"; blank means the user cancelled.
    ''' </summary>
    Public Property FlagOrBarrier() As String
        Get
            Return m_sFlagOrBarrier
        End Get
        Set(ByVal value As String)
            m_sFlagOrBarrier = value
        End Set
    End Property

End Class
