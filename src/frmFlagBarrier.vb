''' <summary>
''' Asks whether clsConvPtToFlag makes edge flags or barriers from the selected points.
''' </summary>
Public Class frmFlagBarrier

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

    Private Sub frmFlagBarrier_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_sFlagOrBarrier = ""
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If optBarrier.Checked Then
            m_sFlagOrBarrier = "Barrier"
        Else
            m_sFlagOrBarrier = "Flag"
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_sFlagOrBarrier = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
